''' <summary>
''' What the add-in shares: the Inventor application it was loaded into, its client id (the GUID of
''' StandardAddInServer), the owner window for its forms and the button pictures.
''' </summary>
Public Module Globals

    Public g_inventorApplication As Inventor.Application

    Public AddInClientID As String = "{09f536a7-f127-403d-bfe8-09cfb29b154a}"

    ''' <summary>
    ''' Gives Inventor's main window handle to Form.Show, so that a form stays above Inventor.
    ''' </summary>
    Public Class WindowWrapper
        Implements System.Windows.Forms.IWin32Window

        Private _hwnd As IntPtr

        Public Sub New(ByVal handle As IntPtr)
            _hwnd = handle
        End Sub

        Public ReadOnly Property Handle As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
            Get
                Return _hwnd
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Turns an image into the stdole.IPictureDisp that Inventor's button definitions take. The
    ''' picture is made here in managed code: it keeps the image and reports its size.
    ''' </summary>
    Public Class PictureDispConverter

        Public Shared Function ToIPictureDisp(ByVal image As Image) As stdole.IPictureDisp
            Return New ManagedPicture(image)
        End Function

        Private Class ManagedPicture
            Implements stdole.IPictureDisp

            Private Const PICTYPE_BITMAP As Short = 1

            Public ReadOnly Image As Image
            Private _hPal As Integer

            Public Sub New(ByVal image As Image)
                Me.Image = image
            End Sub

            Public ReadOnly Property Handle As Integer Implements stdole.IPictureDisp.Handle
                Get
                    Throw New NotSupportedException("A managed picture has no GDI handle.")
                End Get
            End Property

            Public Property hPal As Integer Implements stdole.IPictureDisp.hPal
                Get
                    Return _hPal
                End Get
                Set(value As Integer)
                    _hPal = value
                End Set
            End Property

            Public ReadOnly Property Type As Short Implements stdole.IPictureDisp.Type
                Get
                    Return PICTYPE_BITMAP
                End Get
            End Property

            ' Width and Height are in HIMETRIC units (0.01 mm).
            Public ReadOnly Property Width As Integer Implements stdole.IPictureDisp.Width
                Get
                    Return CInt(Image.Width * 2540 / Image.HorizontalResolution)
                End Get
            End Property

            Public ReadOnly Property Height As Integer Implements stdole.IPictureDisp.Height
                Get
                    Return CInt(Image.Height * 2540 / Image.VerticalResolution)
                End Get
            End Property

            Public Sub Render(hdc As Integer, x As Integer, y As Integer, cx As Integer, cy As Integer, xSrc As Integer, ySrc As Integer, cxSrc As Integer, cySrc As Integer, prcWBounds As IntPtr) Implements stdole.IPictureDisp.Render
                Throw New NotSupportedException("A managed picture has no GDI handle.")
            End Sub
        End Class
    End Class

End Module
