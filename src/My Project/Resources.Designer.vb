Namespace My.Resources

    ''' <summary>
    ''' The add-in's images (button icons and the pictures of the placement forms), read from the
    ''' embedded DALVEVIO.Resources.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("DALVEVIO.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property AISHT() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AISHT"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AISHT_16X16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AISHT_16X16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AQJL() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AQJL"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AQJL_16X16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AQJL_16X16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CJGCT() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CJGCT"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CJGCT_16X16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CJGCT_16X16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DDMX() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DDMX"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DDMX_16X16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DDMX_16X16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DDTP() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DDTP"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DDTP_16X16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DDTP_16X16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DK() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DK"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DK_16X16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DK_16X16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FZFZZJ() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FZFZZJ"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FZFZZJ_16X16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FZFZZJ_16X16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FZMX() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FZMX"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FZMX_16X16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FZMX_16X16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FZTP() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FZTP"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FZTP_16X16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FZTP_16X16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HoleLongX1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HoleLongX1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HoleX1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HoleX1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HoleX2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HoleX2"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SZGCT() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SZGCT"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SZGCT_16X16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SZGCT_16X16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Selection1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Selection1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Selection2_1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Selection2_1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Selection2_2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Selection2_2"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Selection2_4() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Selection2_4"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TPInsert() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TPInsert"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TPInsert_s() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TPInsert_s"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property XFGCT() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("XFGCT"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property XFGCT_16X16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("XFGCT_16X16"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
