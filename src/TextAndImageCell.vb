''' <summary>
''' A grid text cell that draws its Image at the left edge, with the text Value beside it.
''' </summary>
Public Class TextAndImageCell
    Inherits DataGridViewTextBoxCell

    Private CellImage As Image

    Public Property Image() As Image
        Get
            Return CellImage
        End Get
        Set(ByVal value As Image)
            CellImage = value
            ' The text starts after the image.
            Style.Padding = New Padding(value.Width + 4, 0, 0, 0)
        End Set
    End Property

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        If Not IsNothing(CellImage) Then
            graphics.DrawImage(CellImage, cellBounds.Left + 2, cellBounds.Top + (cellBounds.Height - CellImage.Height) \ 2, CellImage.Width, CellImage.Height)
        End If
    End Sub
End Class
