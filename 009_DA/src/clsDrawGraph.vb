Imports Microsoft.VisualBasic
Imports Telerik.WebControls
Public Class clsDrawGraph
    ''' <summary>
    ''' Column 0 gives the bar label and column 1 the value, which must be numeric. Only series 0 is
    ''' filled.
    ''' </summary>
    Sub DrawGraph(ByRef chart As RadChart, ByVal dSetData As DataSet, ByVal ChartItemCount As Int16)
        Dim dRow As DataRow
        Dim iCount As Int16
        Dim chartItem As ChartSeriesItem
        chart.XAxis.Items.Clear()
        chart.ChartSeriesCollection(0).Clear()
        If dSetData.Tables(0).Rows.Count > 0 Then
            iCount = 0
            For Each dRow In dSetData.Tables(0).Rows
                chart.XAxis.AddItem(dRow(0).ToString)
                chartItem = New ChartSeriesItem
                chartItem.YValue = dRow(1)
                chartItem.Name = dRow(0).ToString
                chartItem.ItemMap.ToolTip = "Click here to see the data for " & dRow(0).ToString
                chart.ChartSeriesCollection(0).Items.Add(chartItem)
                ' Stops at ChartItemCount bars. A count of 0 or less is never reached, so every
                ' row is drawn.
                iCount += 1
                'If 2 days we need to show only 2 bar, at most
                If iCount = ChartItemCount Then Exit For
            Next
            ' Pads the axis with blank labels so few rows still take up the full width.
            AddExtraXItems(chart, iCount, ChartItemCount)

        End If

    End Sub

    'Overloading of Drawinf Graph When DataTable passed instead of DataSet
    Sub DrawGraph(ByRef chart As RadChart, ByVal dTable As DataTable, ByVal ChartItemCount As Int16)
        ' Same drawing as the DataSet overload, for a table passed directly.
        Dim dRow As DataRow
        Dim iCount As Int16
        Dim chartItem As ChartSeriesItem
        chart.XAxis.Items.Clear()
        chart.ChartSeriesCollection(0).Clear()
        If dTable.Rows.Count > 0 Then
            iCount = 0
            For Each dRow In dTable.Rows
                chart.XAxis.AddItem(dRow(0).ToString)
                chartItem = New ChartSeriesItem
                chartItem.YValue = dRow(1)
                chartItem.Name = dRow(0).ToString
                chartItem.ItemMap.ToolTip = "Click here to see the data for " & dRow(0).ToString
                chart.ChartSeriesCollection(0).Items.Add(chartItem)
                iCount += 1
                'If 2 days we need to show only 2 bar, at most
                If iCount = ChartItemCount Then Exit For
            Next
            AddExtraXItems(chart, iCount, ChartItemCount)

        End If

    End Sub

    ''' <summary>
    ''' Series 0, 1 and 2 must exist and be Critical, Warning and Information. With no data set the
    ''' chart is left cleared and the series names stay as they were.
    ''' </summary>
    Sub DrawNotificationGraph(ByRef mChart As RadChart, ByVal dSet As DataSet, ByVal RecordFilter As ApplicationConfiguration.ShowRecords)
        Dim dRow As DataRow
        Dim iCriticalCount As Integer = 0
        Dim iInfoCount As Integer = 0
        Dim iWarningCount As Integer = 0

        mChart.XAxis.Items.Clear()
        mChart.ChartSeriesCollection(0).Clear()
        mChart.ChartSeriesCollection(1).Clear()
        mChart.ChartSeriesCollection(2).Clear()

        If Not dSet Is Nothing Then


            If RecordFilter = ApplicationConfiguration.ShowRecords.LastDay Then
                For Each dRow In dSet.Tables(0).Rows

                    mChart.XAxis.AddItem(dRow("chkdate").ToString())
                    mChart.ChartSeriesCollection(0).AddItem(dRow("Critical"))
                    mChart.ChartSeriesCollection(1).AddItem(dRow("Warning"))
                    mChart.ChartSeriesCollection(2).AddItem(dRow("Information"))
                    mChart.XAxis.Label.Text = "Hours"
                    ' Null counts would fail here, so the query has to return numbers.
                    iCriticalCount += dRow("Critical")
                    iWarningCount += dRow("Warning")
                    iInfoCount += dRow("Information")

                Next
            Else
                For Each dRow In dSet.Tables(0).Rows
                    'Removing Time from Day Record Which is Concatinated with Date for Hourly Records
                    mChart.XAxis.AddItem(dRow("chkdate").ToString().Substring(0, dRow("chkdate").ToString().Length - 5))
                    mChart.ChartSeriesCollection(0).AddItem(dRow("Critical"))
                    mChart.ChartSeriesCollection(1).AddItem(dRow("Warning"))
                    mChart.ChartSeriesCollection(2).AddItem(dRow("Information"))
                    mChart.XAxis.Label.Text = "Days"
                    iCriticalCount += dRow("Critical")
                    iWarningCount += dRow("Warning")
                    iInfoCount += dRow("Information")

                Next
            End If

            ' Legend names carry totals, for example "Critical[3]".
            mChart.ChartSeriesCollection(0).Name = "Critical[" & iCriticalCount & "]"
            mChart.ChartSeriesCollection(1).Name = "Warning[" & iWarningCount & "]"
            mChart.ChartSeriesCollection(2).Name = "Information[" & iInfoCount & "]"

        End If
    End Sub

    ''' <summary>
    ''' Adding extra space to the X-Axis in case there are no database records
    ''' </summary>
    ''' <param name="chart">The charts control to use</param>
    ''' <param name="index">The index from which to start entering data into the "x-axis"</param>
    ''' <param name="ChartItemCount">Amount of columns that the chart supports in the x-axis (from the database)</param>
    ''' <remarks>
    ''' In a server full of utilities (AV, PC monitoring, etc..) the x-axis was too short, so we added the possibility to show extra whitespace on the chart
    ''' </remarks>
    Private Sub AddExtraXItems(ByRef chart As RadChart, ByVal index As Int16, ByVal ChartItemCount As Int16)
        Dim iIndex As Int16

        ' The loop is inclusive. With 3 rows and ChartItemCount 5 it adds 3 blank items.
        If index < ChartItemCount Then
            For iIndex = index To ChartItemCount
                chart.XAxis.AddItem("")
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills series items that already exist in place, so the chart must define an item for each
    ''' row index and item 10. Item 10 is relabelled "Others", so an eleventh row gets overwritten.
    ''' </summary>
    Sub DrawChartSoftware(ByVal chart As RadChart, ByVal dSetData As DataSet)
        Dim drow As DataRow
        Dim iCount, iSWCount As Integer
        If dSetData.Tables(0).Rows.Count > 0 Then

            iCount = 0
            ' Table 1 must have a row with TotalSWCount, or this throws.
            iSWCount = dSetData.Tables(1).Rows(0)("TotalSWCount")
            For Each drow In dSetData.Tables(0).Rows
                chart.ChartSeriesCollection(0).Item(iCount).YValue = drow("HostCount")
                chart.ChartSeriesCollection(0).Item(iCount).Label = drow("SWName") & " - #%"
                chart.ChartSeriesCollection(0).Item(iCount).ItemMap.ToolTip = drow("SWName")
                iCount += 1
            Next
            ' Only the label and tooltip are set. The YValue of item 10 keeps whatever it already
            ' had.
            chart.ChartSeriesCollection(0).Item(10).Label = "Others - #%"
            chart.ChartSeriesCollection(0).Item(10).ItemMap.ToolTip = "Others"
        End If
    End Sub

End Class
