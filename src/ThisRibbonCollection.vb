Option Strict On

Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Ribbon

<Global.System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0"), Global.System.Diagnostics.DebuggerNonUserCode()>
Friend NotInheritable Class ThisRibbonCollection
    Inherits RibbonCollectionBase
    ''' <summary>
    ''' Receives the ribbon factory from Globals.Ribbons, which creates this collection lazily.
    ''' </summary>
    Friend Sub New(ByVal factory As RibbonFactory)
        MyBase.New(factory)
    End Sub
    ''' <summary>
    ''' Both default indexers return the ribbons belonging to one Inspector or Explorer window,
    ''' typed as this same class through GetRibbonContextCollection.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As ThisRibbonCollection
        Get
            Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(inspector)
        End Get
    End Property
    Default Friend ReadOnly Property Item(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As ThisRibbonCollection
        Get
            Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(explorer)
        End Get
    End Property
End Class
