Namespace My.Resources

    ''' <summary>
    ''' The project's resources, from My Project/Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Friend ReadOnly ResourceManager As New Global.System.Resources.ResourceManager("ValdeRix.Resources", GetType(Resources).Assembly)

        Friend ReadOnly Property UP() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("UP"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property DOWN() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("DOWN"), System.Drawing.Icon)
            End Get
        End Property

    End Module

End Namespace
