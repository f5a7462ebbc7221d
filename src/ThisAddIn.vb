Imports Microsoft.Office.Interop

''' <summary>
''' Start des Add-Ins: Outlook erzeugt diese Klasse und fragt sie nach dem Ribbon.
''' </summary>
Public Class ThisAddIn
    Inherits Microsoft.Office.Tools.Outlook.OutlookAddInBase

    Friend Application As Outlook.Application

    Public Sub New(ByVal factory As Microsoft.Office.Tools.Outlook.Factory, ByVal application As Outlook.Application)
        Globals.Factory = factory
        Me.Application = application
        Globals.ThisAddIn = Me
    End Sub

    Protected Overrides Function CreateRibbonExtensibilityObject() As Microsoft.Office.Core.IRibbonExtensibility
        Return New Ribbon1()
    End Function
End Class
