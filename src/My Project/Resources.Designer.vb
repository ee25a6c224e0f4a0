Namespace My.Resources

    ''' <summary>
    ''' The strongly typed resources of My Project/Resources.resx.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("InstalledProgramsProject.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property setup16() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("setup16"), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property setup32() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("setup32"), Global.System.Drawing.Icon)
            End Get
        End Property

    End Module

End Namespace
