' Small working replacement for DataGridCustomColumns.DataGridCustomTextBoxColumn, a Compact Framework
' column library that is not served: a text column that paints every second row of its Owner grid,
' unless selected, in AlternatingBackColor.
Imports System.Drawing

Namespace DataGridCustomColumns

    Public Class DataGridCustomTextBoxColumn
        Inherits DataGridTextBoxColumn

        Public Property Owner As DataGrid
        Public Property AlternatingBackColor As Color = SystemColors.Window

        Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
            If rowNum Mod 2 = 1 AndAlso Not Owner.IsSelected(rowNum) Then
                Using alternateBrush As New SolidBrush(AlternatingBackColor)
                    MyBase.Paint(g, bounds, source, rowNum, alternateBrush, foreBrush, alignToRight)
                End Using
            Else
                MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
            End If
        End Sub

    End Class

End Namespace
