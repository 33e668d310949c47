' Provides value-formatting and period-label helpers plus a cancel handler for a data-entry page.
' RequiredFormat hands the date back unchanged, and NewColValue trims a cell value according to
' its format string. GetTP builds a label for the current period from the system clock. The cancel
' button sends the user to the data summary page, passing tableno as TabNo.
Partial Class Table_TestforDatasheet
    Inherits System.Web.UI.Page

    Public Function RequiredFormat(ByVal DateFormat As String, ByVal DateValue As Object) As Object
        Return DateValue
    End Function
    ''' <summary>
    ''' Cleans a raw cell value for display by stripping what its format string would add, and
    ''' returns the value unchanged when nothing matches.
    ''' </summary>
    Public Function NewColValue(ByVal Colvalue As String, ByVal ColFormat As String) As String
        Dim _NewValue As String = ""

        Dim _colStringLength As Integer
        _colStringLength = ColFormat.Length
        ' Applies only when the format starts with "#": a value such as "12.00" becomes "12",
        ' while "12.50" is kept as it is.
        If ColFormat.IndexOf("#") = 0 Then
            If Colvalue.Contains(".") Then
                Dim _values As String = Colvalue
                Dim _parts As Array
                _parts = _values.Split(".")
                If _parts(1).ToString = "00" Then
                    Colvalue = _parts(0).ToString
                End If
            End If
        Else
            ' Walks the format from its last character towards its first and reacts only to double
            ' quotes; every other format character is ignored.
            Do While _colStringLength > 0
                Dim _CharPart As Char
                _CharPart = ColFormat.Chars(_colStringLength - 1)
                Select Case _CharPart.ToString
                    Case Is = """"
                        _colStringLength = _colStringLength - 1
                        Do While _colStringLength > 0
                            _CharPart = ColFormat.Chars(_colStringLength - 1)
                            If _CharPart.ToString = """" Then
                                Exit Do
                            Else
                                _CharPart = ColFormat.Chars(_colStringLength - 1)
                                _NewValue = _CharPart.ToString + _NewValue
                            End If
                            _colStringLength = _colStringLength - 1
                        Loop
                        If _NewValue <> "" Then
                            ' For example, with the format 0.0" kg" and the value "5.0 kg", the
                            ' literal " kg" is collected and removed, which leaves "5.0".
                            Colvalue = Colvalue.Replace(_NewValue, "")
                        End If
                        _NewValue = ""
                End Select
                ' When a quoted literal was just read, this also steps past its opening quote, so
                ' that quote is not taken as the start of another literal.
                _colStringLength = _colStringLength - 1
            Loop
        End If
        Return Colvalue
    End Function
    ''' <summary>
    ''' Maps a period code (I, M, W, Q, Y) to a label built from the current time; any other code
    ''' returns an empty string.
    ''' </summary>
    Public Function GetTP(ByVal Tperiod As String) As String
        Dim _getTp As String = ""
        Dim _weekno As Integer
        Dim _rem As Integer
        Select Case Tperiod

            Case Is = "I"
                _getTp = "I"

            Case Is = "M"

                If Now.Month < 10 Then
                    _getTp = "0" & Now.Month & "-" & Now.Year
                Else
                    _getTp = Now.Month & "-" & Now.Year
                End If

            Case Is = "W"
                _getTp = Now.DayOfWeek & "-" & Now.Year
                ' The week number rounds the day of the year divided by 7 upwards: day 14 gives
                ' week 2, and day 15 gives 2.14, which becomes week 3.
                _rem = Math.Truncate(DateTime.Now.DayOfYear / 7)

                _weekno = IIf((DateTime.Now.DayOfYear / 7) > _rem, _rem + 1, _rem)
                If _weekno < 10 Then
                    _getTp = "0" & _weekno & "-" & DateTime.Now.Year
                Else
                    _getTp = _weekno & "-" & DateTime.Now.Year
                End If

            Case Is = "Q"
                ' Months 1 to 3 map to Q1 and so on, and the year is then appended, as in "Q2-"
                ' followed by the year.
                If Now.Month > 0 And Now.Month <= 3 Then
                    _getTp = "Q1"
                ElseIf Now.Month > 3 And Now.Month <= 6 Then
                    _getTp = "Q2"
                ElseIf Now.Month > 6 And Now.Month <= 9 Then
                    _getTp = "Q3"
                ElseIf Now.Month > 9 And Now.Month <= 12 Then
                    _getTp = "Q4"
                End If
                _getTp = _getTp & "-" & Now.Year
            Case Is = "Y"
                _getTp = Now.Year
        End Select
        Return _getTp
    End Function
    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Returns to the summary page for the same table number.
        Response.Redirect("../DataGridDataEntry/DataSummary.aspx?TabNo=" & tableno)
    End Sub

End Class
