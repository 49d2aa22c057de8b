' Stand-in for Microsoft's Hierarchical FlexGrid ActiveX control (AxMSHFlexGrid), which is not to
' be had here: a small grid control with only the members the screensaver calls. Row 0 is the
' header; columns grow as the code addresses them. Widths are in twips, and a width of 0 hides a
' column.
Imports System.Collections.Generic
Imports System.ComponentModel

Namespace AxMSHierarchicalFlexGridLib

    Public Class DMSHFlexGridEvents_KeyUpEvent
        Public keyCode As Short
        Public shift As Short

        Public Sub New(ByVal keyCode As Short, ByVal shift As Short)
            Me.keyCode = keyCode
            Me.shift = shift
        End Sub
    End Class

    Public Class AxMSHFlexGrid
        Inherits Control
        Implements ISupportInitialize

        Private Const DefaultColWidth As Integer = 960
        Private Const TwipsPerPixel As Integer = 15

        Private ReadOnly Cells As New List(Of List(Of String))
        Private ReadOnly Widths As New Dictionary(Of Integer, Integer)
        Private ReadOnly Alignments As New Dictionary(Of Integer, Integer)
        Private CurrentRow As Integer = 1
        Private CurrentCol As Integer = 0
        Private FixedColor As Color = SystemColors.Control

        Public Event ClickEvent As EventHandler
        Public Event KeyUpEvent(ByVal sender As Object, ByVal e As DMSHFlexGridEvents_KeyUpEvent)

        Public Property OcxState As AxHost.State
        ''' <summary>
        ''' Only stored in this stub and never read, whereas the real control fills its rows from
        ''' the bound recordset.
        ''' </summary>
        Public Property DataSource As Object

        Public Sub New()
            Cells.Add(New List(Of String))
            Cells.Add(New List(Of String))
            BackColor = SystemColors.Window
            DoubleBuffered = True
        End Sub

        ''' <summary>
        ''' Read-only here and equal to the stored rows, header included; the real control lets code
        ''' set Rows to grow or shrink the grid.
        ''' </summary>
        Public ReadOnly Property Rows As Integer
            Get
                Return Cells.Count
            End Get
        End Property

        Public Property Row As Integer
            Get
                Return CurrentRow
            End Get
            Set(ByVal value As Integer)
                If value < 0 Or value >= Cells.Count Then Throw New ArgumentOutOfRangeException("Row", value, "Invalid Row value")
                CurrentRow = value
            End Set
        End Property

        Public Property Col As Integer
            Get
                Return CurrentCol
            End Get
            Set(ByVal value As Integer)
                ' Only negative values are refused here, so Col may point past the last column,
                ' where Text reads empty or grows the row; the real control refuses a Col at or
                ' past Cols.
                If value < 0 Then Throw New ArgumentOutOfRangeException("Col", value, "Invalid Col value")
                CurrentCol = value
            End Set
        End Property

        ' The current cell's text.
        Public Overrides Property Text As String
            Get
                If Cells Is Nothing Then Return ""
                Dim Line As List(Of String) = Cells(CurrentRow)
                If CurrentCol < Line.Count Then Return Line(CurrentCol)
                Return ""
            End Get
            Set(ByVal value As String)
                If Cells Is Nothing Then Exit Property
                Dim Line As List(Of String) = Cells(CurrentRow)
                Do While Line.Count <= CurrentCol
                    Line.Add("")
                Loop
                Line(CurrentCol) = value
                Invalidate()
            End Set
        End Property

        ' Adds a last row whose cells are the tab-separated parts of Item.
        Public Sub AddItem(ByVal Item As String)
            Cells.Add(New List(Of String)(Item.Split(ControlChars.Tab)))
            Invalidate()
        End Sub

        Public Sub RemoveItem(ByVal Index As Integer)
            If Index < 0 Or Index >= Cells.Count Then Throw New ArgumentOutOfRangeException("Index", Index, "Invalid Row value")
            Cells.RemoveAt(Index)
            If CurrentRow >= Cells.Count Then CurrentRow = Cells.Count - 1
            Invalidate()
        End Sub

        ''' <summary>
        ''' Band is ignored in this stub; in the real control it names the band whose column is
        ''' meant.
        ''' </summary>
        Public Property ColWidth(ByVal Index As Integer, Optional ByVal Band As Integer = 0) As Integer
            Get
                If Widths.ContainsKey(Index) Then Return Widths(Index)
                Return DefaultColWidth
            End Get
            Set(ByVal value As Integer)
                Widths(Index) = value
                Invalidate()
            End Set
        End Property

        ' 0 to 2 align left, 3 to 5 centre, 6 to 8 right.
        Public Property ColAlignment(ByVal Index As Integer) As Integer
            Get
                If Alignments.ContainsKey(Index) Then Return Alignments(Index)
                Return 0
            End Get
            Set(ByVal value As Integer)
                Alignments(Index) = value
                Invalidate()
            End Set
        End Property

        Public Property BackColorFixed As Color
            Get
                Return FixedColor
            End Get
            Set(ByVal value As Color)
                FixedColor = value
                Invalidate()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Function RowHeight() As Integer
            Return Font.Height + 4
        End Function

        Private Function ColumnCount() As Integer
            Dim Count As Integer = 0
            For Each Line As List(Of String) In Cells
                Count = Math.Max(Count, Line.Count)
            Next
            Return Count
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim Height As Integer = RowHeight()
            Dim Columns As Integer = ColumnCount()
            Using Fixed As New SolidBrush(FixedColor), Lines As New Pen(SystemColors.ControlDark)
                For r As Integer = 0 To Cells.Count - 1
                    Dim Top As Integer = r * Height
                    If Top > ClientSize.Height Then Exit For
                    Dim Left As Integer = 0
                    For c As Integer = 0 To Columns - 1
                        Dim Width As Integer = ColWidth(c) \ TwipsPerPixel
                        If Width <= 0 Then Continue For
                        Dim Cell As New Rectangle(Left, Top, Width, Height)
                        If r = 0 Then e.Graphics.FillRectangle(Fixed, Cell)
                        e.Graphics.DrawRectangle(Lines, Cell)
                        Dim Value As String = ""
                        If c < Cells(r).Count Then Value = Cells(r)(c)
                        Dim Flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis
                        If ColAlignment(c) \ 3 = 1 Then Flags = Flags Or TextFormatFlags.HorizontalCenter
                        If ColAlignment(c) \ 3 = 2 Then Flags = Flags Or TextFormatFlags.Right
                        TextRenderer.DrawText(e.Graphics, Value, Font, Cell, ForeColor, Flags)
                        Left += Width
                    Next
                Next
            End Using
        End Sub

        ' A click selects the cell under the mouse, then raises ClickEvent.
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim Clicked As Integer = e.Y \ RowHeight()
            If Clicked > 0 And Clicked < Cells.Count Then CurrentRow = Clicked
            Dim Left As Integer = 0
            For c As Integer = 0 To ColumnCount() - 1
                Left += ColWidth(c) \ TwipsPerPixel
                If e.X < Left Then
                    CurrentCol = c
                    Exit For
                End If
            Next
            Invalidate()
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            RaiseEvent ClickEvent(Me, e)
        End Sub

        ' Up and down move the current row; the key's release raises KeyUpEvent.
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            ' Only Up and Down move here, keeping off the header row; the real control also moves
            ' the current column with Left and Right.
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Up And CurrentRow > 1 Then CurrentRow -= 1
            If e.KeyCode = Keys.Down And CurrentRow < Cells.Count - 1 Then CurrentRow += 1
        End Sub

        Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            RaiseEvent KeyUpEvent(Me, New DMSHFlexGridEvents_KeyUpEvent(CShort(e.KeyCode), CShort(CInt(e.Modifiers) >> 16)))
        End Sub

    End Class

End Namespace
