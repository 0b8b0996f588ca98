Namespace My.Resources

    ' My.Resources: the resources of My Project\Resources.resx.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("TelreMex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ' The sound played at the end of a firmware upload and of a serial number write.
        Friend ReadOnly Property success() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("success")
            End Get
        End Property

    End Module

End Namespace
