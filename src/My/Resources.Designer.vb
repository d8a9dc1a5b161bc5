Namespace My.Resources

    ''' <summary>
    ''' The project's resources from Resources.resx: the logo shown in the setup dialog.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ASCOM.EltaFen.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ASCOM() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ASCOM"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
