''' <summary>
''' Columna "Name" del contenedor en Arbol: muestra el nombre de cada objeto (columna HiddenName de
''' la misma fila) y recuadra la celda sobre la que está el ratón.
''' </summary>
Public Class DataGridViewRolloverCellColumn
    Inherits DataGridViewColumn

    Public Sub New()
        Me.CellTemplate = New DataGridViewRolloverCell()
        Me.Name = "Name"
        Me.HeaderText = "Nombre"
    End Sub
End Class

Public Class DataGridViewRolloverCell
    Inherits DataGridViewTextBoxCell

    'El valor de la celda es el nombre del objeto de la fila enlazada
    Protected Overrides Function GetValue(ByVal rowIndex As Integer) As Object
        If Me.DataGridView IsNot Nothing AndAlso rowIndex >= 0 AndAlso Me.DataGridView.Columns.Contains("HiddenName") Then
            Return Me.DataGridView.Item("HiddenName", rowIndex).Value
        End If
        Return MyBase.GetValue(rowIndex)
    End Function

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, _
            ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, _
            ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, _
            ByVal paintParts As DataGridViewPaintParts)
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        'Si el ratón está sobre la celda se dibuja un recuadro
        If cellBounds.Contains(Me.DataGridView.PointToClient(Cursor.Position)) Then
            graphics.DrawRectangle(Pens.Blue, New Rectangle(cellBounds.X + 1, cellBounds.Y + 1, cellBounds.Width - 4, cellBounds.Height - 4))
        End If
    End Sub

    'Al entrar o salir el ratón se repinta la celda
    Protected Overrides Sub OnMouseEnter(ByVal rowIndex As Integer)
        Me.DataGridView.InvalidateCell(Me.ColumnIndex, rowIndex)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal rowIndex As Integer)
        Me.DataGridView.InvalidateCell(Me.ColumnIndex, rowIndex)
    End Sub
End Class
