Namespace My.Resources

    ''' <summary>
    ''' The project's own resources (from Resources.resx).
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        ''' <summary>The resource manager of Resources.resx.</summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>Title of the source-type error message.</summary>
        Friend ReadOnly Property str23query() As String
            Get
                Return ResourceManager.GetString("str23query")
            End Get
        End Property
    End Module
End Namespace
