' Stand-in for the VSTO runtime (Microsoft.Office.Tools.Outlook and .Ribbon): only what the add-in's
' generated glue (Globals, ThisAddIn, the collection classes) calls.
Imports System.Collections.Generic
Imports System.Reflection

Namespace Microsoft.Office.Tools.Outlook

    Public Class Factory
        Private ReadOnly ribbonFactory As New Microsoft.Office.Tools.Ribbon.RibbonFactory()

        Public Function GetRibbonFactory() As Microsoft.Office.Tools.Ribbon.RibbonFactory
            Return ribbonFactory
        End Function
    End Class

    Public Interface IFormRegion
    End Interface

    Public Class FormRegionCollectionBase
        Protected ReadOnly Regions As IList(Of IFormRegion)

        Public Sub New(ByVal list As IList(Of IFormRegion))
            Regions = list
        End Sub
    End Class

    ''' <summary>The add-in's base class; the host creates the derived ThisAddIn and asks it for its ribbon.</summary>
    Public MustInherit Class OutlookAddInBase
        ' This host has no form regions.
        Private ReadOnly formRegions As New List(Of IFormRegion)

        Public Function GetFormRegions() As IList(Of IFormRegion)
            Return formRegions
        End Function

        Public Function GetFormRegions(ByVal window As Object, ByVal collectionType As Type) As Object
            Return Activator.CreateInstance(collectionType, New Object() {formRegions})
        End Function

        Protected Friend Overridable Function CreateRibbonExtensibilityObject() As Microsoft.Office.Core.IRibbonExtensibility
            Return Nothing
        End Function
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Ribbon

    Public Class RibbonFactory
    End Class

    Public Class RibbonCollectionBase
        Private ReadOnly factory As RibbonFactory

        Public Sub New(ByVal factory As RibbonFactory)
            Me.factory = factory
        End Sub

        ' The designer ribbons of one window; the add-in's ribbon is XML, so each window's collection is empty.
        Protected Function GetRibbonContextCollection(Of T As RibbonCollectionBase)(ByVal context As Object) As T
            Return CType(Activator.CreateInstance(GetType(T), BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic,
                                                  Nothing, New Object() {factory}, Nothing), T)
        End Function
    End Class

End Namespace
