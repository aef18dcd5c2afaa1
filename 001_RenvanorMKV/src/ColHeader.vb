''' <summary>
''' Column header for a list view that takes its text, width and alignment in one constructor and
''' keeps a public ascending flag for callers that sort by this column.
''' </summary>
Public Class ColHeader
    Inherits ColumnHeader
    Public ascending As Boolean
    Sub New(ByVal text As String, ByVal width As Integer, ByVal align As HorizontalAlignment, ByVal asc As Boolean)

        Me.Text = text
        Me.Width = width
        Me.TextAlign = align
        Me.ascending = asc

    End Sub
End Class
