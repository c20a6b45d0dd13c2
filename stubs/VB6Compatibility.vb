' Stand-in for Microsoft.VisualBasic.Compatibility (the VB6 support library of the .NET
' Framework, not to be had here): the VB6 members the resize module calls.
Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Module Support
        ''' <summary>Twips (1/1440 inch) in one pixel of the screen, across.</summary>
        Public Function TwipsPerPixelX() As Single
            Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                Return 1440 / g.DpiX
            End Using
        End Function

        ''' <summary>Twips in one pixel of the screen, down.</summary>
        Public Function TwipsPerPixelY() As Single
            Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                Return 1440 / g.DpiY
            End Using
        End Function

        ''' <summary>The same font at another size.</summary>
        Public Function FontChangeSize(ByVal font As Font, ByVal size As Single) As Font
            Return New Font(font.FontFamily, size, font.Style, font.Unit)
        End Function
    End Module
End Namespace
