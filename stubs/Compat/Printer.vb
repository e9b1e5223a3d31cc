' Stand-in for the VB6 Printer of the Visual Basic Power Packs (a printing device). It keeps the
' page position and measures text with the default font; nothing is sent to a printer.
Imports System.Drawing

Namespace Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
    Public Class Printer
        Public CurrentX As Single
        Public CurrentY As Single
        Public DrawWidth As Short = 1
        ' An A4 page in twips, the VB6 default scale.
        Public ScaleWidth As Single = 11906
        Public ScaleHeight As Single = 16838

        Public Sub Print(ParamArray Items() As Object)
            CurrentX = 0
            CurrentY += TextHeight("X")
        End Sub

        Public Function TextWidth(Text As String) As Single
            Return TextRenderer.MeasureText(Text, SystemFonts.DefaultFont).Width * 15
        End Function

        Public Function TextHeight(Text As String) As Single
            Return TextRenderer.MeasureText(Text, SystemFonts.DefaultFont).Height * 15
        End Function

        Public Sub Line(X1 As Single, Y1 As Single, X2 As Single, Y2 As Single)
            CurrentX = X2
            CurrentY = Y2
        End Sub
    End Class
End Namespace
