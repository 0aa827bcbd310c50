' Stand-in for the CustomControls.MonthCalendar control (NuevoParte_form.calendario and
' NuevoCalendario_form.new_calendario): a grid of CalendarDimensions months starting at ViewStart,
' drawn with Graphics.DrawString. Pressing the left button on a day updates the selection
' (in Manual mode the day is toggled into SelectionRanges; dragging extends the range), and only
' then MouseDown and, on release, MouseClick are raised. BoldedDates are drawn bold in
' ColorTable.DayTextBold. The arrows in the first row of headers scroll by ScrollChange months
' within MinDate..MaxDate. The control sizes itself from CalendarDimensions and its fonts, and
' the months share its client area if the form scales it.

Namespace CustomControls

    Public Enum MonthCalendarSelectionMode
        ''' <summary>
        ''' This stub defines only Manual; the library's enum also has other selection modes.
        ''' </summary>
        Manual = 4
    End Enum

    Public Class MonthCalendarColorTable
        Public Property Border As Color = Color.FromArgb(154, 198, 255)
        Public Property DayActiveGradientBegin As Color = Color.FromArgb(255, 243, 207)
        Public Property DayActiveText As Color = Color.Black
        Public Property DayActiveTodayCircleBorder As Color = Color.Red
        Public Property DaySelectedText As Color = Color.Black
        Public Property DayText As Color = Color.Black
        Public Property DayTextBold As Color = Color.Black
        Public Property DayTodayCircleBorder As Color = Color.Red
    End Class

    Public Class MonthCalendar
        Inherits Control

        ' Natural width of a day cell.
        Private Const CellWidth As Integer = 20
        Private Const MonthPadding As Integer = 5

        Private ReadOnly boldedDatesValue As New List(Of Date)
        Private ReadOnly selectionRangesValue As New List(Of SelectionRange)
        Private selectionRangeValue As New SelectionRange(DateTime.Today, DateTime.Today)
        Private minDateValue As Date = New Date(1900, 1, 1)
        Private maxDateValue As Date = New Date(9998, 12, 31)
        Private viewStartValue As Date = New Date(DateTime.Today.Year, DateTime.Today.Month, 1)
        Private calendarDimensionsValue As New Size(1, 1)
        Private headerFontValue As Font = New Font("Segoe UI", 9.0F)
        ' The day where the left button went down, while dragging a range.
        Private dragAnchor As Date? = Nothing

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            ' Every click is a click: two quick clicks on two days must both raise MouseClick.
            SetStyle(ControlStyles.StandardDoubleClick, False)
            BackColor = Color.White
            UpdateSize()
        End Sub

        Public ReadOnly Property ColorTable As New MonthCalendarColorTable()
        Public Property SelectionMode As MonthCalendarSelectionMode = MonthCalendarSelectionMode.Manual
        Public Property ScrollChange As Integer = 1
        ''' <summary>
        ''' ShowFooter and ShowWeekHeader are stored but nothing in this stub draws a footer or week
        ''' numbers, unlike the library control, which shows them when they are True.
        ''' </summary>
        Public Property ShowFooter As Boolean = True
        Public Property ShowWeekHeader As Boolean = True

        ' The dates drawn bold. Changing the list does not repaint by itself.
        Public ReadOnly Property BoldedDates As List(Of Date)
            Get
                Return boldedDatesValue
            End Get
        End Property

        ' The ranges drawn as selected.
        Public ReadOnly Property SelectionRanges As List(Of SelectionRange)
            Get
                Return selectionRangesValue
            End Get
        End Property

        ' The last range clicked or dragged (or set); SelectionStart/End are its ends.
        Public Property SelectionRange As SelectionRange
            Get
                Return selectionRangeValue
            End Get
            Set(value As SelectionRange)
                If value Is Nothing Then Return
                selectionRangeValue = New SelectionRange(value.Start.Date, value.End.Date)
                selectionRangesValue.Clear()
                selectionRangesValue.Add(selectionRangeValue)
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property SelectionStart As Date
            Get
                Return selectionRangeValue.Start
            End Get
        End Property

        Public ReadOnly Property SelectionEnd As Date
            Get
                Return selectionRangeValue.End
            End Get
        End Property

        ' Invalid values (MinDate not before MaxDate) are ignored.
        Public Property MinDate As Date
            Get
                Return minDateValue
            End Get
            Set(value As Date)
                If value >= maxDateValue Then Return
                minDateValue = value
                ViewStart = viewStartValue
            End Set
        End Property

        Public Property MaxDate As Date
            Get
                Return maxDateValue
            End Get
            Set(value As Date)
                If value <= minDateValue Then Return
                maxDateValue = value
                ViewStart = viewStartValue
            End Set
        End Property

        ' The first day of the first month shown. It is kept so that the months shown stay
        ' within MinDate..MaxDate as far as possible.
        Public Property ViewStart As Date
            Get
                Return viewStartValue
            End Get
            Set(value As Date)
                Dim start As New Date(value.Year, value.Month, 1)
                Dim lastStart As Date = New Date(maxDateValue.Year, maxDateValue.Month, 1).AddMonths(1 - MonthCount())
                If start > lastStart Then start = lastStart
                Dim firstStart As New Date(minDateValue.Year, minDateValue.Month, 1)
                If start < firstStart Then start = firstStart
                viewStartValue = start
                Invalidate()
            End Set
        End Property

        ' Columns and rows of months shown.
        Public Property CalendarDimensions As Size
            Get
                Return calendarDimensionsValue
            End Get
            Set(value As Size)
                calendarDimensionsValue = New Size(Math.Max(1, value.Width), Math.Max(1, value.Height))
                UpdateSize()
                ViewStart = viewStartValue
            End Set
        End Property

        Public Property HeaderFont As Font
            Get
                Return headerFontValue
            End Get
            Set(value As Font)
                If value Is Nothing Then Return
                headerFontValue = value
                UpdateSize()
            End Set
        End Property

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            UpdateSize()
        End Sub

        ' ---- Layout ----

        Private Function MonthCount() As Integer
            Return calendarDimensionsValue.Width * calendarDimensionsValue.Height
        End Function

        Private Function HeaderHeight() As Integer
            Return headerFontValue.Height + 6
        End Function

        ' The size of one month when the control has its natural size: header, weekday names
        ' and six weeks.
        Private Function NaturalMonthSize() As Size
            Return New Size(7 * CellWidth + 2 * MonthPadding, HeaderHeight() + 7 * (Font.Height + 2) + MonthPadding)
        End Function

        Private Sub UpdateSize()
            Dim m As Size = NaturalMonthSize()
            Size = New Size(m.Width * calendarDimensionsValue.Width + 2, m.Height * calendarDimensionsValue.Height + 2)
            Invalidate()
        End Sub

        ' The months share the client area (the form may have scaled the control).
        Private Function MonthSize() As Size
            Return New Size(Math.Max(1, (ClientSize.Width - 2) \ calendarDimensionsValue.Width),
                            Math.Max(1, (ClientSize.Height - 2) \ calendarDimensionsValue.Height))
        End Function

        Private Function DayWidth() As Integer
            Return Math.Max(1, (MonthSize().Width - 2 * MonthPadding) \ 7)
        End Function

        Private Function RowHeight() As Integer
            Return Math.Max(1, (MonthSize().Height - HeaderHeight() - MonthPadding) \ 7)
        End Function

        Private Function MonthBounds(index As Integer) As Rectangle
            Dim m As Size = MonthSize()
            Dim col As Integer = index Mod calendarDimensionsValue.Width
            Dim row As Integer = index \ calendarDimensionsValue.Width
            Return New Rectangle(1 + col * m.Width, 1 + row * m.Height, m.Width, m.Height)
        End Function

        Private Function FirstColumn() As DayOfWeek
            Return Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
        End Function

        ' The cell of a day in the months shown, in client coordinates; Empty if not shown.
        Public Function GetDayRectangle(day As Date) As Rectangle
            day = day.Date
            Dim index As Integer = (day.Year - viewStartValue.Year) * 12 + day.Month - viewStartValue.Month
            If index < 0 OrElse index >= MonthCount() Then Return Rectangle.Empty
            Dim bounds As Rectangle = MonthBounds(index)
            Dim first As New Date(day.Year, day.Month, 1)
            Dim cell As Integer = (CInt(first.DayOfWeek) - CInt(FirstColumn()) + 7) Mod 7 + day.Day - 1
            Return New Rectangle(bounds.X + MonthPadding + (cell Mod 7) * DayWidth(),
                                 bounds.Y + HeaderHeight() + (1 + cell \ 7) * RowHeight(),
                                 DayWidth(), RowHeight())
        End Function

        Private Function DayAt(p As Point) As Date?
            For index As Integer = 0 To MonthCount() - 1
                If MonthBounds(index).Contains(p) Then
                    Dim first As Date = viewStartValue.AddMonths(index)
                    For d As Integer = 0 To Date.DaysInMonth(first.Year, first.Month) - 1
                        If GetDayRectangle(first.AddDays(d)).Contains(p) Then Return first.AddDays(d)
                    Next
                End If
            Next
            Return Nothing
        End Function

        Private Function PreviousArrow() As Rectangle
            Dim b As Rectangle = MonthBounds(0)
            Return New Rectangle(b.X + 2, b.Y + 2, HeaderHeight() - 4, HeaderHeight() - 4)
        End Function

        Private Function NextArrow() As Rectangle
            Dim b As Rectangle = MonthBounds(calendarDimensionsValue.Width - 1)
            Return New Rectangle(b.Right - HeaderHeight() + 2, b.Y + 2, HeaderHeight() - 4, HeaderHeight() - 4)
        End Function

        Private Function IsSelectable(day As Date) As Boolean
            Return day >= minDateValue.Date AndAlso day <= maxDateValue
        End Function

        Private Function IsSelected(day As Date) As Boolean
            For Each r As SelectionRange In selectionRangesValue
                If day >= r.Start.Date AndAlso day <= r.End.Date Then Return True
            Next
            Return False
        End Function

        ' ---- Mouse ----

        ' Clicks the given day through the same path as a mouse click (for tests).
        Public Sub ClickDate(day As Date)
            Dim r As Rectangle = GetDayRectangle(day)
            If r.IsEmpty Then Throw New ArgumentOutOfRangeException("day", "The day is not shown.")
            Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
            OnMouseDown(e)
            OnMouseUp(e)
            OnClick(e)
            OnMouseClick(e)
        End Sub

        ' The selection is updated before the MouseDown event is raised.
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            dragAnchor = Nothing
            If e.Button = MouseButtons.Left Then
                Dim day As Date? = DayAt(e.Location)
                If day.HasValue AndAlso IsSelectable(day.Value) Then
                    Dim d As Date = day.Value
                    selectionRangeValue = New SelectionRange(d, d)
                    Dim existing As SelectionRange = selectionRangesValue.Find(Function(r) d >= r.Start.Date AndAlso d <= r.End.Date)
                    If existing IsNot Nothing Then
                        selectionRangesValue.Remove(existing)
                    Else
                        selectionRangesValue.Add(selectionRangeValue)
                        dragAnchor = d
                    End If
                    Invalidate()
                ElseIf PreviousArrow().Contains(e.Location) Then
                    ViewStart = viewStartValue.AddMonths(-ScrollChange)
                ElseIf NextArrow().Contains(e.Location) Then
                    ViewStart = viewStartValue.AddMonths(ScrollChange)
                End If
            End If
            MyBase.OnMouseDown(e)
        End Sub

        ' Dragging with the left button extends the range begun at MouseDown.
        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            If dragAnchor.HasValue AndAlso (e.Button And MouseButtons.Left) = MouseButtons.Left Then
                Dim day As Date? = DayAt(e.Location)
                If day.HasValue AndAlso IsSelectable(day.Value) Then
                    Dim a As Date = dragAnchor.Value
                    Dim range As New SelectionRange(If(day.Value < a, day.Value, a), If(day.Value < a, a, day.Value))
                    selectionRangesValue.Remove(selectionRangeValue)
                    selectionRangeValue = range
                    selectionRangesValue.Add(range)
                    Invalidate()
                End If
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            dragAnchor = Nothing
            MyBase.OnMouseUp(e)
        End Sub

        ' The handlers change BoldedDates and SelectionRanges, so repaint afterwards.
        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Invalidate()
        End Sub

        ' ---- Painting ----

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim names As Globalization.DateTimeFormatInfo = Globalization.CultureInfo.CurrentCulture.DateTimeFormat
            Dim boldFont As New Font(Font, FontStyle.Bold)
            Dim bolded As New HashSet(Of Date)
            For Each d As Date In boldedDatesValue
                bolded.Add(d.Date)
            Next

            Using borderPen As New Pen(ColorTable.Border), center As New StringFormat(),
                  headerBrush As New SolidBrush(ColorTable.DayActiveText),
                  dayBrush As New SolidBrush(ColorTable.DayText),
                  boldBrush As New SolidBrush(ColorTable.DayTextBold),
                  selectedBrush As New SolidBrush(ColorTable.DaySelectedText),
                  selectedBack As New SolidBrush(ColorTable.DayActiveGradientBegin),
                  todayPen As New Pen(ColorTable.DayTodayCircleBorder)
                center.Alignment = StringAlignment.Center
                center.LineAlignment = StringAlignment.Center
                g.DrawRectangle(borderPen, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)

                For index As Integer = 0 To MonthCount() - 1
                    Dim bounds As Rectangle = MonthBounds(index)
                    Dim first As Date = viewStartValue.AddMonths(index)

                    ' Header with the month name and year.
                    Dim header As New Rectangle(bounds.X, bounds.Y, bounds.Width, HeaderHeight())
                    Dim title As String = names.GetMonthName(first.Month) & " " & first.Year.ToString()
                    title = Char.ToUpper(title(0)) & title.Substring(1)
                    g.DrawString(title, headerFont, headerBrush, header, center)
                    g.DrawLine(borderPen, bounds.X + MonthPadding, header.Bottom - 1, bounds.Right - MonthPadding, header.Bottom - 1)

                    ' Weekday names.
                    For c As Integer = 0 To 6
                        Dim dow As DayOfWeek = CType((CInt(FirstColumn()) + c) Mod 7, DayOfWeek)
                        Dim r As New Rectangle(bounds.X + MonthPadding + c * DayWidth(), header.Bottom, DayWidth(), RowHeight())
                        g.DrawString(names.GetShortestDayName(dow), Font, headerBrush, r, center)
                    Next

                    ' Days.
                    For d As Integer = 0 To Date.DaysInMonth(first.Year, first.Month) - 1
                        Dim day As Date = first.AddDays(d)
                        Dim r As Rectangle = GetDayRectangle(day)
                        Dim brush As Brush = dayBrush
                        Dim f As Font = Font
                        If IsSelected(day) Then
                            g.FillRectangle(selectedBack, r.X, r.Y, r.Width - 1, r.Height - 1)
                            g.DrawRectangle(borderPen, r.X, r.Y, r.Width - 1, r.Height - 1)
                            brush = selectedBrush
                        End If
                        If bolded.Contains(day) Then
                            f = boldFont
                            brush = boldBrush
                        End If
                        If Not IsSelectable(day) Then brush = SystemBrushes.GrayText
                        g.DrawString((d + 1).ToString(), f, brush, r, center)
                        If day = DateTime.Today Then g.DrawEllipse(todayPen, r.X, r.Y, r.Width - 1, r.Height - 1)
                    Next
                Next

                ' Scroll arrows, when there is somewhere to scroll to.
                If viewStartValue > New Date(minDateValue.Year, minDateValue.Month, 1) Then
                    DrawArrow(g, headerBrush, PreviousArrow(), True)
                End If
                If viewStartValue.AddMonths(MonthCount()) <= maxDateValue Then
                    DrawArrow(g, headerBrush, NextArrow(), False)
                End If
            End Using
            boldFont.Dispose()
            MyBase.OnPaint(e)
        End Sub

        Private Sub DrawArrow(g As Graphics, brush As Brush, r As Rectangle, pointsLeft As Boolean)
            Dim midY As Integer = r.Y + r.Height \ 2
            Dim half As Integer = r.Height \ 3
            Dim points() As Point
            If pointsLeft Then
                points = {New Point(r.X + half, midY), New Point(r.X + 2 * half, midY - half), New Point(r.X + 2 * half, midY + half)}
            Else
                points = {New Point(r.Right - half, midY), New Point(r.Right - 2 * half, midY - half), New Point(r.Right - 2 * half, midY + half)}
            End If
            g.FillPolygon(brush, points)
        End Sub

    End Class

End Namespace
