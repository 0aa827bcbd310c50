' Stand-in for the Pabo.Calendar MonthCalendar control (the twelve month views of
' ReformaCalendarioDetalles): shows one month (ActiveMonth), weeks start on the Culture's first
' day (Monday for es-ES). Every time it paints it raises DayQueryInfo for each day of the month,
' and when OwnerDraw is set it uses the returned Info colours and bold. Clicking a day raises
' DayClick with the date as a short date string and repaints. Only what the program uses is here.

Imports System.Globalization

Namespace Pabo.Calendar

    ''' <summary>
    ''' Lays out a header, a weekday row and six equal week rows, and both painting and click
    ''' hit-testing go through GetDayRectangle, so only days of the active month get a cell. Unlike
    ''' the Pabo control, which also draws trailing days of the neighbouring months, a footer, month
    ''' selector arrows in the header and the selected day, this stub stores ShowTrailingDates,
    ''' ShowFooter, ShowToday, Header.MonthSelectors, SelectionMode, ImageList,
    ''' Month.BackgroundImage and the Selected colours without ever reading them. None of those
    ''' things is drawn, and the shown month changes only when ActiveMonth is set.
    ''' </summary>
    Public Enum mcSelectionMode
        One = 1
    End Enum

    Public Class ActiveMonthSettings
        Private ReadOnly owner As MonthCalendar
        Private monthValue As Integer = DateTime.Today.Month
        Private yearValue As Integer = DateTime.Today.Year

        Friend Sub New(owner As MonthCalendar)
            Me.owner = owner
        End Sub

        Public Property Month As Integer
            Get
                Return monthValue
            End Get
            Set(value As Integer)
                If value >= 1 AndAlso value <= 12 Then
                    monthValue = value
                    owner.Invalidate()
                End If
            End Set
        End Property

        Public Property Year As Integer
            Get
                Return yearValue
            End Get
            Set(value As Integer)
                If value >= 1 AndAlso value <= 9998 Then
                    yearValue = value
                    owner.Invalidate()
                End If
            End Set
        End Property
    End Class

    Public Class HeaderSettings
        Public Property BackColor1 As Color = Color.RoyalBlue
        Public Property Font As Font = Control.DefaultFont
        Public Property MonthSelectors As Boolean = True
        Public Property TextColor As Color = Color.White
    End Class

    Public Class FooterSettings
        Public Property Font As Font = Control.DefaultFont
    End Class

    Public Class SelectedColors
        Public Property BackColor As Color = Color.Transparent
        Public Property Border As Color = Color.Transparent
    End Class

    Public Class WeekendColors
        Public Property BackColor1 As Color = Color.LightGoldenrodYellow
    End Class

    Public Class MonthColors
        Public ReadOnly Property Selected As New SelectedColors()
        Public ReadOnly Property Weekend As New WeekendColors()
    End Class

    Public Class MonthSettings
        Public ReadOnly Property Colors As New MonthColors()
        Public Property BackgroundImage As Image
        Public Property DateFont As Font = Control.DefaultFont
        Public Property TextFont As Font = Control.DefaultFont
    End Class

    Public Class WeekdaySettings
        Public Property Font As Font = Control.DefaultFont
    End Class

    Public Class WeeknumberSettings
        Public Property Font As Font = Control.DefaultFont
    End Class

    ' What a DayQueryInfo handler may set for one day.
    Public Class DayInfo
        Public Property BackColor1 As Color = Color.Empty
        Public Property DateColor As Color = Color.Empty
        Public Property BoldedDate As Boolean = False
    End Class

    Public Class DayQueryInfoEventArgs
        Inherits EventArgs

        Public Sub New(day As Date)
            Me.Date = day
        End Sub

        Public ReadOnly Property [Date] As Date
        Public ReadOnly Property Info As New DayInfo()
        Public Property OwnerDraw As Boolean = False
    End Class

    Public Class DayClickEventArgs
        Inherits EventArgs

        Public Sub New(day As String)
            Me.Date = day
        End Sub

        ' The day as Date.ToShortDateString(), so DateTime.Parse gives it back.
        Public ReadOnly Property [Date] As String
    End Class

    Public Class MonthCalendar
        Inherits Control

        Public Event DayQueryInfo(sender As Object, e As DayQueryInfoEventArgs)
        Public Event DayClick(sender As Object, e As DayClickEventArgs)

        Private ReadOnly activeMonthValue As ActiveMonthSettings
        Private cultureValue As CultureInfo = CultureInfo.CurrentCulture

        Public Sub New()
            activeMonthValue = New ActiveMonthSettings(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            ' Every click is a click: two quick clicks on two days must both raise DayClick.
            SetStyle(ControlStyles.StandardDoubleClick, False)
            BackColor = Color.White
            Size = New Size(191, 159)
        End Sub

        Public ReadOnly Property ActiveMonth As ActiveMonthSettings
            Get
                Return activeMonthValue
            End Get
        End Property

        Public Property Culture As CultureInfo
            Get
                Return cultureValue
            End Get
            Set(value As CultureInfo)
                If value IsNot Nothing Then
                    cultureValue = value
                    Invalidate()
                End If
            End Set
        End Property

        Public ReadOnly Property Footer As New FooterSettings()
        Public ReadOnly Property Header As New HeaderSettings()
        Public ReadOnly Property Month As New MonthSettings()
        Public ReadOnly Property Weekdays As New WeekdaySettings()
        Public ReadOnly Property Weeknumbers As New WeeknumberSettings()
        Public Property ImageList As ImageList
        Public Property MinDate As Date = New Date(1900, 1, 1)
        Public Property MaxDate As Date = New Date(9998, 12, 31)
        Public Property SelectionMode As mcSelectionMode = mcSelectionMode.One
        Public Property SelectTrailingDates As Boolean = True
        Public Property ShowFooter As Boolean = True
        Public Property ShowToday As Boolean = True
        Public Property ShowTrailingDates As Boolean = True

        ' Makes every day be queried again through DayQueryInfo and repainted.
        Public Sub ResetDateInfo()
            Invalidate()
        End Sub

        ' Layout: header, weekday names, then six week rows filling the rest.
        Private Function HeaderHeight() As Integer
            Return Header.Font.Height + 6
        End Function

        Private Function WeekdayHeight() As Integer
            Return Weekdays.Font.Height + 4
        End Function

        Private Function FirstDayOfMonth() As Date
            Return New Date(ActiveMonth.Year, ActiveMonth.Month, 1)
        End Function

        Private Function ColumnOf(day As Date) As Integer
            Return (CInt(day.DayOfWeek) - CInt(Culture.DateTimeFormat.FirstDayOfWeek) + 7) Mod 7
        End Function

        ' The rectangle of a day of the active month, in client coordinates; Empty for other days.
        Public Function GetDayRectangle(day As Date) As Rectangle
            Dim first As Date = FirstDayOfMonth()
            If day.Year <> first.Year OrElse day.Month <> first.Month Then Return Rectangle.Empty
            Dim top As Integer = HeaderHeight() + WeekdayHeight()
            Dim cellWidth As Integer = ClientSize.Width \ 7
            Dim cellHeight As Integer = Math.Max(1, (ClientSize.Height - top) \ 6)
            Dim index As Integer = ColumnOf(first) + day.Day - 1
            Return New Rectangle((index Mod 7) * cellWidth, top + (index \ 7) * cellHeight, cellWidth, cellHeight)
        End Function

        Private Function DayAt(p As Point) As Date?
            Dim first As Date = FirstDayOfMonth()
            For d As Integer = 1 To Date.DaysInMonth(first.Year, first.Month)
                Dim day As Date = first.AddDays(d - 1)
                If GetDayRectangle(day).Contains(p) Then Return day
            Next
            Return Nothing
        End Function

        ' Clicks the given day through the same path as a mouse click (for tests).
        Public Sub ClickDate(day As Date)
            Dim r As Rectangle = GetDayRectangle(day.Date)
            If r.IsEmpty Then Throw New ArgumentOutOfRangeException("day", "The day is not shown.")
            Dim center As New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2)
            Dim e As New MouseEventArgs(MouseButtons.Left, 1, center.X, center.Y, 0)
            OnMouseDown(e)
            OnMouseUp(e)
            OnClick(e)
            OnMouseClick(e)
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim day As Date? = DayAt(e.Location)
            If day.HasValue AndAlso day.Value >= MinDate.Date AndAlso day.Value <= MaxDate Then
                RaiseEvent DayClick(Me, New DayClickEventArgs(day.Value.ToShortDateString()))
                ' The handler changes the holiday lists, so the days are queried again.
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim first As Date = FirstDayOfMonth()
            Dim names As DateTimeFormatInfo = Culture.DateTimeFormat

            Using center As New StringFormat()
                center.Alignment = StringAlignment.Center
                center.LineAlignment = StringAlignment.Center

                ' Header: month name and year.
                Dim headerRect As New Rectangle(0, 0, ClientSize.Width, HeaderHeight())
                Using b As New SolidBrush(Header.BackColor1)
                    g.FillRectangle(b, headerRect)
                End Using
                Dim title As String = names.GetMonthName(first.Month) & " " & first.Year.ToString()
                title = Char.ToUpper(title(0), Culture) & title.Substring(1)
                Using b As New SolidBrush(Header.TextColor)
                    g.DrawString(title, Header.Font, b, headerRect, center)
                End Using

                ' Weekday names, starting on the culture's first day.
                Dim cellWidth As Integer = ClientSize.Width \ 7
                For c As Integer = 0 To 6
                    Dim dow As Integer = (CInt(names.FirstDayOfWeek) + c) Mod 7
                    Dim r As New Rectangle(c * cellWidth, HeaderHeight(), cellWidth, WeekdayHeight())
                    g.DrawString(names.GetShortestDayName(CType(dow, DayOfWeek)), Weekdays.Font, Brushes.Black, r, center)
                Next
                g.DrawLine(Pens.Gray, 0, HeaderHeight() + WeekdayHeight() - 1, ClientSize.Width, HeaderHeight() + WeekdayHeight() - 1)

                ' Days: each one is queried, then drawn with the returned colours.
                For d As Integer = 1 To Date.DaysInMonth(first.Year, first.Month)
                    Dim day As Date = first.AddDays(d - 1)
                    Dim r As Rectangle = GetDayRectangle(day)
                    Dim query As New DayQueryInfoEventArgs(day)
                    RaiseEvent DayQueryInfo(Me, query)

                    Dim back As Color = Color.Empty
                    Dim fore As Color = Color.Black
                    Dim bold As Boolean = False
                    If day.DayOfWeek = DayOfWeek.Saturday OrElse day.DayOfWeek = DayOfWeek.Sunday Then
                        back = Month.Colors.Weekend.BackColor1
                    End If
                    If query.OwnerDraw Then
                        If Not query.Info.BackColor1.IsEmpty Then back = query.Info.BackColor1
                        If Not query.Info.DateColor.IsEmpty Then fore = query.Info.DateColor
                        bold = query.Info.BoldedDate
                    End If
                    If day < MinDate.Date OrElse day > MaxDate Then fore = SystemColors.GrayText

                    If Not back.IsEmpty Then
                        Using b As New SolidBrush(back)
                            g.FillRectangle(b, r.X + 1, r.Y + 1, r.Width - 2, r.Height - 2)
                        End Using
                    End If
                    Using f As New Font(Month.DateFont, If(bold, FontStyle.Bold, FontStyle.Regular))
                        Using b As New SolidBrush(fore)
                            g.DrawString(d.ToString(), f, b, r, center)
                        End Using
                    End Using
                Next
            End Using
            MyBase.OnPaint(e)
        End Sub

    End Class

End Namespace
