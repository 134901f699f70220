' Stand-in for the outside control RichTextBoxPrintCtrl (a RichTextBox that can print itself).
' Print draws the text from one character index to another inside the page's margin bounds and
' returns the index of the first character that did not fit.
Imports System.Drawing.Printing

Namespace RichTextBoxPrintCtrl.RichTextBoxPrintCtrl
    Public Class RichTextBoxPrintCtrl
        Inherits RichTextBox

        Public Function Print(ByVal charFrom As Integer, ByVal charTo As Integer, ByVal e As PrintPageEventArgs) As Integer
            If charFrom >= charTo Then Return charTo
            Dim text As String = Me.Text.Substring(charFrom, charTo - charFrom)
            ' MarginBounds come in hundredths of an inch, and Mono's printer Graphics draws in points
            ' whatever its PageUnit: the text is measured and drawn in points, inside bounds in points.
            e.Graphics.PageUnit = GraphicsUnit.Point
            Dim bounds As New RectangleF(e.MarginBounds.X * 0.72F, e.MarginBounds.Y * 0.72F, e.MarginBounds.Width * 0.72F, e.MarginBounds.Height * 0.72F)
            Dim fitted, lines As Integer
            Using format As New StringFormat(StringFormatFlags.LineLimit)
                e.Graphics.MeasureString(text, Me.Font, bounds.Size, format, fitted, lines)
                e.Graphics.DrawString(text.Substring(0, fitted), Me.Font, Brushes.Black, bounds, format)
            End Using
            Return charFrom + fitted
        End Function
    End Class
End Namespace
