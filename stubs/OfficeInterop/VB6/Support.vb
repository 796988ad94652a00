' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.Support (the VB6 compatibility library, which has
' no runtime copy here). Only the pixel-to-twip conversions the code calls.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public NotInheritable Class Support
        Private Const TwipsPerInch As Double = 1440

        Private Sub New()
        End Sub

        ''' <summary>Converts a horizontal length in pixels to twips at the screen's horizontal DPI.</summary>
        Public Shared Function PixelsToTwipsX(x As Double) As Double
            Return x * TwipsPerInch / ScreenDpi(True)
        End Function

        ''' <summary>Converts a vertical length in pixels to twips at the screen's vertical DPI.</summary>
        Public Shared Function PixelsToTwipsY(y As Double) As Double
            Return y * TwipsPerInch / ScreenDpi(False)
        End Function

        Private Shared Function ScreenDpi(isHorizontal As Boolean) As Double
            Using bitmap As New Bitmap(1, 1)
                Using g = Graphics.FromImage(bitmap)
                    Return If(isHorizontal, g.DpiX, g.DpiY)
                End Using
            End Using
        End Function
    End Class
End Namespace
