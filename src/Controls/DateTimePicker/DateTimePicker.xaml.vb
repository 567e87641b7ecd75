' Code-behind for a date and time picker built from seven combo boxes: year, month, day, 12-hour
' hour, minute, second and AM/PM. Their combined selection lives in the two-way SelectedDate
' dependency property. An incoming SelectedDate is split into the boxes by OnSelectedDateChanged.
' Selector_SelectionChanged reads all the boxes back, rebuilds the day list for the chosen month
' and year, and writes a new DateTime to SelectedDate. _currentDate remembers the last value built
' from the boxes, so that writing it back does not push it into the boxes again.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports IxbeDor.Controls.DateTimePicker.Overrides

Namespace Controls.DateTimePicker
Public Class DateTimePicker
    ''' <summary>
    ''' These four day lists, of 31, 30, 28 and 29 days, are swapped into DaySelector.ItemsSource by
    ''' Selector_SelectionChanged.
    ''' </summary>
    Private ReadOnly _dayRange31 As IEnumerable(Of Int32) = Enumerable.Range(1, 31)
    Private ReadOnly _dayRange30 As IEnumerable(Of Int32) = Enumerable.Range(1, 30)
    Private ReadOnly _febRange As IEnumerable(Of Int32) = Enumerable.Range(1, 28)
    Private ReadOnly _febRangeLeap As IEnumerable(Of Int32) = Enumerable.Range(1, 29)
    ''' <summary>
    ''' Any month not listed here, other than February, gets the 30-day list.
    ''' </summary>
    Private ReadOnly _monthsWith31 As IEnumerable(Of Integer) = {1, 3, 5, 7, 8, 10, 12}
    Private _currentDate As DateTime

    Public Shared ReadOnly SelectedDateProperty As _
        DependencyProperty = DependencyProperty.Register("SelectedDate", GetType(DateTime), _
                GetType(DateTimePicker), _
                New FrameworkPropertyMetadata(
                     DateTime.MinValue,
                     FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                     AddressOf OnSelectedDateChanged))

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MonthSelector.ItemsSource = Enumerable.Range(1, 12)
        DaySelector.ItemsSource = _dayRange31
        ' Covers the 100 years before the current year through the 99 after, because Range(start,
        ' 200) ends at start + 199.
        YearSelector.ItemsSource = Enumerable.Range(DateTime.Now.Year - 100, 200)

        ' Union keeps the order 12, 1, 2 … 11, so an entry's index equals its hour Mod 12; index 0
        ' is the 12 o'clock entry.
        HourSelector.ItemsSource = New Int32() {12}.Union(Enumerable.Range(1, 11))
        MinuteSelector.ItemsSource = Enumerable.Range(0, 60)
        SecondSelector.ItemsSource = Enumerable.Range(0, 60)
        AmPmSelector.ItemsSource = New String() {"AM", "PM"}
        ' This is set after all item lists exist. It differs from the default MinValue, so the
        ' change callback fires and fills every box.
        SelectedDate = DateTime.Now
    End Sub

    Public Property SelectedDate() As DateTime
        Get
            Return DirectCast(GetValue(SelectedDateProperty), DateTime)
        End Get
        Set(value As DateTime)
            SetValue(SelectedDateProperty, value)
        End Set
    End Property

    Private Shared Sub OnSelectedDateChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim picker = CType(dp, DateTimePicker)
        Dim newDate = DirectCast(e.NewValue, DateTime)
        ' Selector_SelectionChanged stores _currentDate before it sets SelectedDate, so its own
        ' write-back matches here and the boxes are left alone. Only outside values are pushed
        ' into the boxes.
        If Not picker._currentDate.Equals(newDate) Then
            picker.YearSelector.SelectedItem = newDate.Year
            picker.MonthSelector.SelectedItem = newDate.Month
            picker.DaySelector.SelectedItem = newDate.Day
            ' Selects by index, not by item: hours 0 and 12 both give index 0 (the "12" entry),
            ' and 15 gives index 3 (the "3" entry). The AM/PM half is set below.
            picker.HourSelector.SelectedIndex = newDate.Hour Mod 12
            picker.MinuteSelector.SelectedItem = newDate.Minute
            picker.SecondSelector.SelectedItem = newDate.Second

            picker.AmPmSelector.SelectedIndex = If(newDate.Hour > 11, 1, 0)
        End If
    End Sub

    Private Sub Selector_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim comboBoxes() As System.Windows.Controls.ComboBox = {YearSelector, MonthSelector, DaySelector, HourSelector, MinuteSelector, SecondSelector, AmPmSelector}
        ' Skips the work while any box still has no selection, which avoids unboxing Nothing
        ' below.
        If comboBoxes.Any(Function(c) Equals(c.SelectedItem, Nothing)) Then
            Return
        End If

        Dim month As Integer = DirectCast(MonthSelector.SelectedItem, Integer)
        Dim year As Integer = DirectCast(YearSelector.SelectedItem, Integer)
        Dim day As Integer = DirectCast(DaySelector.SelectedItem, Integer)
        ' Converts back to 24-hour time and relies on AM being index 0 and PM index 1. For
        ' example, 12 PM gives 0 + 12 = 12, 12 AM gives 0, and 3 PM gives 3 + 12 = 15.
        Dim hours As Integer = (DirectCast(HourSelector.SelectedItem, Integer) Mod 12) + (AmPmSelector.SelectedIndex * 12)
        Dim minutes As Integer = DirectCast(MinuteSelector.SelectedItem, Integer)
        Dim seconds As Integer = DirectCast(SecondSelector.SelectedItem, Integer)

        ' Only a year, month or day change can alter how many days are valid, so the day list is
        ' rebuilt only then.
        If New [Overrides].ComboBox() {YearSelector, MonthSelector, DaySelector}.Any(Function(c) c.Equals(sender)) Then

            ' Example: if day 31 is selected when February is chosen, the list becomes 1–28 and
            ' the day is clamped to 28. In a leap year the list is 1–29 and the day is clamped to
            ' 29.
            If month = 2 Then
                If DateTime.IsLeapYear(year) Then
                    DaySelector.ItemsSource = _febRangeLeap
                    If day > 29 Then
                        DaySelector.SelectedItem = 29
                    End If
                Else
                    DaySelector.ItemsSource = _febRange
                    If day > 28 Then
                        DaySelector.SelectedItem = 28
                    End If
                End If
            ElseIf _monthsWith31.Contains(month) Then
                DaySelector.ItemsSource = _dayRange31
                ' The day is selected again after the list is replaced; any day from 1 to 31 is
                ' valid here.
                DaySelector.SelectedItem = day
            Else
                DaySelector.ItemsSource = _dayRange30
                If day > 30 Then
                    DaySelector.SelectedItem = 30
                End If
            End If
        End If

        ' The day is read again because the clamping above may have changed the selection, while
        ' the local variable still holds the old day.
        day = DirectCast(DaySelector.SelectedItem, Integer)

        ' This must come before the SelectedDate assignment so that OnSelectedDateChanged sees a
        ' matching value.
        _currentDate = New DateTime(year, month, day, hours, minutes, seconds)
        SelectedDate = _currentDate
    End Sub
End Class
End Namespace
