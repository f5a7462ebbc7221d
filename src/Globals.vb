Option Strict On

<Global.System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0"), Global.System.Diagnostics.DebuggerNonUserCode()>
Friend NotInheritable Class Globals
    ''' <summary>
    ''' Private constructor: the class only holds shared state and is never instantiated.
    ''' </summary>
    Private Sub New()
    End Sub

    Private Shared _ThisAddIn As ThisAddIn

    ''' <summary>
    ''' Write-once: the first assignment stores the add-in, and any later assignment throws
    ''' NotSupportedException, so the reference cannot be swapped once set.
    ''' </summary>
    Friend Shared Property ThisAddIn() As ThisAddIn
        Get
            Return _ThisAddIn
        End Get
        Set(ByVal value As ThisAddIn)
            If _ThisAddIn Is Nothing Then
                _ThisAddIn = value
            Else
                Throw New NotSupportedException()
            End If
        End Set
    End Property

    Shared _factory As Microsoft.Office.Tools.Outlook.Factory

    ''' <summary>
    ''' Same write-once rule as ThisAddIn; Ribbons depends on this being assigned before its first
    ''' read.
    ''' </summary>
    Friend Shared Property Factory() As Microsoft.Office.Tools.Outlook.Factory
        Get
            Return _factory
        End Get
        Set(ByVal value As Microsoft.Office.Tools.Outlook.Factory)
            If _factory Is Nothing Then
                _factory = value
            Else
                Throw New NotSupportedException()
            End If
        End Set
    End Property

    Shared _ThisRibbonCollection As ThisRibbonCollection
    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            ' Created lazily on first read from the factory's ribbon factory; if Factory is still
            ' Nothing at that point, the call on _factory fails.
            If _ThisRibbonCollection Is Nothing Then
                _ThisRibbonCollection = New ThisRibbonCollection(_factory.GetRibbonFactory())
            End If
            Return _ThisRibbonCollection
        End Get
    End Property

    Shared _ThisFormRegionCollection As ThisFormRegionCollection
    Friend Shared ReadOnly Property FormRegions() As ThisFormRegionCollection
        Get
            ' Built once from ThisAddIn.GetFormRegions(), so ThisAddIn must already be assigned;
            ' later reads return the same cached instance.
            If _ThisFormRegionCollection Is Nothing Then
                _ThisFormRegionCollection = New ThisFormRegionCollection(ThisAddIn.GetFormRegions())
            End If

            Return _ThisFormRegionCollection
        End Get
    End Property
End Class
