Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ValviBex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ap_icon_database_add() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ap_icon_database_add"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ap_icon_tag_blue_add() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ap_icon_tag_blue_add"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property favicon() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("favicon"), System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
