' Loads lab alert rows for the session's HoCode and keeps those whose DELAYTIMEINHR falls in the
' hour band named by the Type request value. It then adds a readable DelayTime column and binds
' the result to Rpttest. Page_Load checks the session before any data is read, and the binding
' fires the per-row handler that renders each column.
Imports Cylaza.Sysatro.CAS
Imports System.Linq

Partial Class LabResult_LabDashboardTestDetails
    Inherits System.Web.UI.Page
    Dim _genfun As New GenFunction
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _genfun.CheckSession()
        LoadGrid(Request("Type"))
    End Sub
    ''' <summary>
    ''' The bands are half-open: gtOneHrs takes values above 1 up to and including 2, and so on
    ''' through gtFourHrs, while gtFiveHrs takes everything above 5. A delay of 1 hour or less
    ''' matches no band.
    ''' </summary>
    Private Sub LoadGrid(ByVal sType As String)
        Dim objData As New DataTable
        Dim objlabalert As New Cylaza.Sysatro.CAS.Domain.LabResultBLL
        Dim resultTable As New DataTable
        objData = objlabalert.GetAlertData(Session("HoCode"))
        ' Clone copies the columns but no rows, so an unknown or missing Type, or a band with no
        ' matches, still leaves an empty table with the right schema to bind.
        resultTable = objData.Clone

        Select Case sType
            Case "gtOneHrs"
                If objData.Rows.Count > 0 Then
                    Dim results() As DataRow
                    results = objData.Select("[DELAYTIMEINHR] > 1 AND [DELAYTIMEINHR] <= 2")
                    If results.Count > 0 Then

                        ' CopyToDataTable throws on an empty sequence, which is why it is called
                        ' only after the count check; it builds a new table from the rows' schema.
                        resultTable = results.CopyToDataTable
                    End If
                End If

            Case "gtTwoHrs"
                If objData.Rows.Count > 0 Then
                    Dim results() As DataRow
                    results = objData.Select("[DELAYTIMEINHR] > 2 AND [DELAYTIMEINHR] <= 3")
                    If results.Count > 0 Then
                        resultTable = results.CopyToDataTable
                    End If
                End If

            Case "gtThreeHrs"
                If objData.Rows.Count > 0 Then
                    Dim results() As DataRow
                    results = objData.Select("[DELAYTIMEINHR] > 3 AND [DELAYTIMEINHR] <= 4")
                    If results.Count > 0 Then
                        resultTable = results.CopyToDataTable
                    End If
                End If

            Case "gtFourHrs"
                If objData.Rows.Count > 0 Then
                    Dim results() As DataRow
                    results = objData.Select("[DELAYTIMEINHR] > 4 AND [DELAYTIMEINHR] <= 5")
                    If results.Count > 0 Then
                        resultTable = results.CopyToDataTable
                    End If
                End If

            Case "gtFiveHrs"
                If objData.Rows.Count > 0 Then
                    Dim results() As DataRow
                    results = objData.Select("[DELAYTIMEINHR] > 5")
                    If results.Count > 0 Then
                        resultTable = results.CopyToDataTable
                    End If
                End If
        End Select

        ' Added after the filtering because CopyToDataTable replaces resultTable with a table that
        ' lacks this column, and the repeater's row binding reads it.
        resultTable.Columns.Add("DelayTime")


        If resultTable.Rows.Count > 0 Then
            Dim drDelay As DataRow
            For Each drDelay In resultTable.Rows
                Dim sDelayTime As String
                Dim sDelayinHr As String
                Dim sDelayinMin As String
                Dim dHourFraction As Double

                sDelayinHr = drDelay("DELAYTIMEINHR").ToString.Trim()


                Dim sHr() As String
                ' Splits on the decimal point, so "2.5" gives a whole-hour part of "2"; a value
                ' with no point keeps the whole string, which leaves a zero fraction.
                sHr = sDelayinHr.Split(".")


                ' The fraction of an hour: for example, 2.5 - 2 = 0.5, which becomes 30 minutes
                ' below.
                dHourFraction = CType(sDelayinHr, Double) - CType(sHr(0), Double)
                ' Minutes that round up to 60 are carried into the hour, so 2.995 shows "3 hr 0 m".
                If CType(dHourFraction * 60, Integer) = 60 Then
                    sHr(0) = CType(sHr(0), Integer) + 1
                    dHourFraction = 0
                End If

                sDelayTime = Math.Abs(CType(sHr(0), Integer)) & " hr "



                ' Minutes are rounded to the nearest whole minute, not truncated; for example,
                ' 1.51 gives 0.51 × 60 = 30.6, shown as "1 hr 31 m".
                sDelayinMin = Math.Abs(CType(dHourFraction * 60, Integer)) & " m"

                sDelayTime = sDelayTime & sDelayinMin


                drDelay("DelayTime") = sDelayTime

            Next
        End If


        Rpttest.DataSource = resultTable
        Rpttest.DataBind()

    End Sub

End Class
