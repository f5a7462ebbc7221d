Option Strict On

Imports Microsoft.Office.Tools.Outlook

<Global.System.Diagnostics.DebuggerNonUserCode()>
Friend NotInheritable Class ThisFormRegionCollection
    Inherits FormRegionCollectionBase

    ''' <summary>
    ''' Wraps the add-in's full list of form regions; Globals.FormRegions builds this once and
    ''' caches it.
    ''' </summary>
    Public Sub New(ByVal list As IList(Of IFormRegion))
        MyBase.New(list)
    End Sub


    ''' <summary>
    ''' The default indexers narrow the list to the regions of one Explorer or Inspector window.
    ''' Each read calls ThisAddIn.GetFormRegions again, because nothing is cached here.
    ''' </summary>
    Default Friend ReadOnly Property Item(
            ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As WindowFormRegionCollection
        Get
            Return CType(Globals.ThisAddIn.GetFormRegions(explorer, GetType(WindowFormRegionCollection)), _
                WindowFormRegionCollection)
        End Get
    End Property


    Default Friend ReadOnly Property Item(
            ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As WindowFormRegionCollection
        Get
            Return CType(Globals.ThisAddIn.GetFormRegions(inspector, GetType(WindowFormRegionCollection)), _
                WindowFormRegionCollection)
        End Get
    End Property
End Class


''' <summary>
''' Typed holder for the per-window result, so the indexers above can return a collection type
''' distinct from the add-in-wide one.
''' </summary>
<Global.System.Diagnostics.DebuggerNonUserCode()>
Friend NotInheritable Class WindowFormRegionCollection
    Inherits FormRegionCollectionBase

    Public Sub New(ByVal list As IList(Of IFormRegion))
        MyBase.New(list)
    End Sub
End Class
