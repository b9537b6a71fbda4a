' Fills a RadChart with notification counts per time slot, with three series in fixed positions:
' index 0 Critical, 1 Warning and 2 Information. DrawGraph picks the data source from the record
' filter and clears the old points. It then adds one axis item and three values per row and
' finally writes the totals into the series names. SetXAxis and SetSeriesAppearance only set axis
' labels and styling.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Web
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Management
Imports System.Security.Cryptography
Imports System.Drawing
Imports ApplicationConfiguration
Imports Telerik.WebControls
Imports System.Collections


Public Class clsNotificationGraph


    ''' <summary>
    '''  Loads the chart data.
    ''' </summary>
    ''' <param name="mChart">Chart object.</param>
    ''' <param name="PluginList">Arraylist PluginList.</param>
    ''' <param name="Recovered">Boolean </param>
    ''' <param name="CheckDate">DateTime</param>
    ''' <remarks></remarks>
    Public Sub DrawGraph(ByRef mChart As RadChart, PluginList As ArrayList, RecordFilter As ApplicationConfiguration.ShowRecords, Optional Recovered As Boolean = True, Optional CheckDate As DateTime = Nothing)
        Dim mDataRow As DataRow
        Dim mDataSet As DataSet
        Dim Critical As Integer = 0
        Dim Information As Integer = 0
        Dim Warning As Integer = 0

        ' The chart must already hold at least three series; all are cleared so a redraw never
        ' adds to earlier points.
        mChart.XAxis.Items.Clear()
        mChart.ChartSeriesCollection(0).Clear()
        mChart.ChartSeriesCollection(1).Clear()
        mChart.ChartSeriesCollection(2).Clear()

        mDataSet = Nothing

        Select Case RecordFilter

            ' LastHour and LastDay ignore PluginList and CheckDate; only the other filters pass
            ' them on to GetChartData.
            Case ApplicationConfiguration.ShowRecords.LastHour
                mDataSet = clsNotification.GetLastHourNotificationCount(Recovered)
                If mDataSet IsNot Nothing Then
                    For Each mDataRow In mDataSet.Tables(0).Rows
                        mChart.XAxis.AddItem(mDataRow("chkdate").ToString)
                        ' Critical, Warning and Information must be non-null numbers, since CDbl
                        ' and the running totals convert them directly.
                        mChart.ChartSeriesCollection(0).AddItem(CDbl(mDataRow("Critical")))
                        mChart.ChartSeriesCollection(1).AddItem(CDbl(mDataRow("Warning")))
                        mChart.ChartSeriesCollection(2).AddItem(CDbl(mDataRow("Information")))
                        ' The axis label is set inside the loop, so with no rows it keeps its
                        ' previous text.
                        DirectCast(mChart.XAxis.Label, ChartAxisLabel).Text = "Minutes"
                        Critical += mDataRow("Critical")
                        Warning += mDataRow("Warning")
                        Information += mDataRow("Information")
                    Next
                End If
            Case ApplicationConfiguration.ShowRecords.LastDay
                mDataSet = clsNotification.GetLast24HourNotificationCount(Recovered)
                If mDataSet IsNot Nothing Then
                    For Each mDataRow In mDataSet.Tables(0).Rows
                        mChart.XAxis.AddItem(mDataRow("chkdate").ToString)
                        mChart.ChartSeriesCollection(0).AddItem(CDbl(mDataRow("Critical")))
                        mChart.ChartSeriesCollection(1).AddItem(CDbl(mDataRow("Warning")))
                        mChart.ChartSeriesCollection(2).AddItem(CDbl(mDataRow("Information")))
                        DirectCast(mChart.XAxis.Label, ChartAxisLabel).Text = "Hours"
                        Critical += mDataRow("Critical")
                        Warning += mDataRow("Warning")
                        Information += mDataRow("Information")
                    Next
                End If
            Case Else
                mDataSet = clsNotification.GetChartData(PluginList, RecordFilter, CheckDate, Recovered)
                If mDataSet IsNot Nothing Then
                    For Each mDataRow In mDataSet.Tables(0).Rows
                        ' The last five characters of chkdate are cut off, so a 16-character value
                        ' shows as its first 11; a value shorter than five characters makes
                        ' Substring throw.
                        mChart.XAxis.AddItem(mDataRow("chkdate").ToString.Substring(0, mDataRow("chkdate").ToString.Length - 5))
                        mChart.ChartSeriesCollection(0).AddItem(CDbl(mDataRow("Critical")))
                        mChart.ChartSeriesCollection(1).AddItem(CDbl(mDataRow("Warning")))
                        mChart.ChartSeriesCollection(2).AddItem(CDbl(mDataRow("Information")))
                        DirectCast(mChart.XAxis.Label, ChartAxisLabel).Text = "Days"
                        Critical += mDataRow("Critical")
                        Warning += mDataRow("Warning")
                        Information += mDataRow("Information")

                    Next
                End If
        End Select

        ' Totals go into the legend names, e.g. rows with Critical 2 and 3 give Critical[5]; if no
        ' data came back the names read [0].
        mChart.ChartSeriesCollection(0).Name = "Critical[" + Critical.ToString() + "]"
        mChart.ChartSeriesCollection(1).Name = "Warning[" + Warning.ToString() + "]"
        mChart.ChartSeriesCollection(2).Name = "Information[" + Information.ToString() + "]"


    End Sub
    Public Sub SetXAxis(ByRef mChart As RadChart)
        Dim DayValue As Short
        Dim Count As Short
        Dim LastDate As DateTime
        Dim CurDate As DateTime = Now
        LastDate = Now
        LastDate = LastDate.AddDays(7)
        ' Now plus seven days, minus a fresh Now, is about a seven-day span, so the start day is
        ' the weekday one week back, normally today's weekday. DayOfWeek counts Sunday as 0, so
        ' adding 1 gives a value from 1 to 7.
        DayValue = CurDate.Subtract(LastDate.Subtract(Now)).DayOfWeek + 1
        mChart.XAxis.Clear()
        For Count = 0 To 6
            ' With a Sunday-first system week, DayValue 4 yields the short name for Wednesday, so
            ' the labels run Wednesday through Tuesday, with 8 wrapping back to 1.
            mChart.XAxis.AddItem(WeekdayName(DayValue, True, FirstDayOfWeek.System))
            DayValue = DayValue + 1
            If DayValue = 8 Then
                DayValue = 1
            End If

        Next
    End Sub


    ''' <summary>
    ''' Only the styling changes here; the series data is untouched.
    ''' </summary>
    Public Sub SetSeriesAppearance(ByVal series As ChartSeries)
        'set a FillStyle - fill the chart with a solid color
        series.Appearance.FillStyle = FillStyle.Solid
        'set a thinner line for the series
        series.LineWidth = 1
        'add a PointMark and adjust some of its appearance properties
        series.PointMark = ChartPointMark.EmptyDot
    End Sub
End Class
