Namespace My.Resources
    ''' <summary>The images of My Project\Resources.resx that the installer's code names.</summary>
    Friend Module Resources
        Private ReadOnly Gerente As New Global.System.Resources.ResourceManager("TorneLia.Resources", GetType(Resources).Assembly)

        Friend ReadOnly Property _78293_water_fills_square_progress_bar As Global.System.Drawing.Bitmap
            Get
                Return CType(Gerente.GetObject("78293-water-fills-square-progress-bar"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _93874_workingg As Global.System.Drawing.Bitmap
            Get
                Return CType(Gerente.GetObject("93874-workingg"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
