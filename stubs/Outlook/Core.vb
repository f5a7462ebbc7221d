' Stand-in for Office's Microsoft.Office.Core ribbon types: only what the add-in calls.
Namespace Microsoft.Office.Core

    Public Interface IRibbonExtensibility
        Function GetCustomUI(ByVal RibbonID As String) As String
    End Interface

    Public Interface IRibbonControl
    End Interface

    Public Interface IRibbonUI
    End Interface

End Namespace
