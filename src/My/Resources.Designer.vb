Option Strict On
Option Explicit On


Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("VerbentrainerDLL.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property English() As String
            Get
                Return ResourceManager.GetString("English")
            End Get
        End Property

        Friend ReadOnly Property German() As String
            Get
                Return ResourceManager.GetString("German")
            End Get
        End Property

        Friend ReadOnly Property Verbentrainer() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Verbentrainer"), Global.System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
