' Builds the option lists for year, month and day drop-downs as lists of DropDownListDate_Data.
' Every list starts with a placeholder item whose Value is -1, and the real entries follow it. A
' langId of 1 gives English placeholder and month labels, and any other value gives Thai. Year is
' the only method that looks at the clock. The two-argument Year calls the three-argument form
' with one year forward. Month and Day do not depend on each other or on the current date.
Partial Public Class Shops
    Public Class DropDownListDate

        ''' <summary>
        ''' limitYear counts the years back, the current year included, and the range always reaches
        ''' one year past the current year.
        ''' </summary>
        Public Shared Function Year(langId As Integer, limitYear As Integer) As List(Of DropDownListDate_Data)
            Return Year(langId, limitYear, 1)
        End Function

        ''' <summary>
        ''' กำหนดช่วงเวลาได้เอง เช่น 3 ปี ย้อนหลัง และ 2 ปี ข้างหน้า
        ''' </summary>
        ''' <param name="langId"></param>
        ''' <param name="startYear">ช่วงปีย้อนหลัง</param>
        ''' <param name="endYear">ช่วงปีข้างหน้า</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Year(langId As Integer, startYear As Integer, endYear As Integer) As List(Of DropDownListDate_Data)
            Dim yearIndex As Integer
            Dim buddhistEraOffset As Integer
            Dim yearList As List(Of DropDownListDate_Data) = New List(Of DropDownListDate_Data)

            ' Turns the relative counts into absolute years. With current year Y, startYear 3 and
            ' endYear 2, the loop runs from Y+1-3 = Y-2 to Y+2, which is five years. A startYear
            ' of 0 starts the range at Y+1.
            startYear = (Now.Year + 1) - startYear
            endYear = Now.Year + endYear

            ' Only the Thai Text gets the 543 offset. Value always holds the Gregorian year,
            ' so stored values do not change with langId.
            If langId = 1 Then
                buddhistEraOffset = 0
            Else
                buddhistEraOffset = 543
            End If

            ' Placeholder entry. Its Value of -1 cannot collide with any real year, so a caller
            ' can tell that nothing was chosen.
            Dim emp As DropDownListDate_Data = New DropDownListDate_Data
            If (langId = 1) Then
                emp.Text = "-- Year --"
            Else
                emp.Text = "-- ปี --"
            End If

            emp.Value = -1
            yearList.Add(emp)

            ' Both bounds are inclusive. If the computed start is past the end, for example when
            ' endYear is negative and startYear is 0, the loop adds nothing and only the
            ' placeholder is returned.
            For yearIndex = startYear To endYear
                Dim data As DropDownListDate_Data = New DropDownListDate_Data
                data.Text = (yearIndex + buddhistEraOffset).ToString
                data.Value = yearIndex
                yearList.Add(data)
            Next

            Return yearList
        End Function

        ''' <summary>
        ''' Always returns 13 items: the placeholder with Value -1, then January through December
        ''' with Values 1 to 12. Only langId 1 selects English labels.
        ''' </summary>
        Public Shared Function Month(langId As Integer) As List(Of DropDownListDate_Data)
            Dim monthList As List(Of DropDownListDate_Data)
            Dim monthData As DropDownListDate_Data
            Dim i As Integer
            Dim thaiIndex As Integer
            Dim otherIndex As Integer
            ' The text and value arrays are parallel and indexed 0 to 12. Index 0 is the
            ' placeholder, so from index 1 on the index equals the month number. The loops below
            ' depend on each array having exactly 13 entries.
            Dim monthTextEN As String() = {"-- Month --",
                                "January",
                                "February",
                                "March",
                                "April",
                                "May",
                                "June",
                                "July",
                                "August",
                                "September",
                                "October",
                                "November",
                                "December"}
            Dim monthValueEN As Integer() = {-1, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12}
            Dim monthTextTH As String() = {"-- เดือน --",
                                "มกราคม",
                                "กุมภาพันธ์",
                                "มีนาคม",
                                "เมษายน",
                                "พฤษภาคม",
                                "มิถุนายน",
                                "กรกฏาคม",
                                "สิงหาคม",
                                "กันยายน",
                                "ตุลาคม",
                                "พฤศจิกายน",
                                "ธันวาคม"}
            Dim monthValueTH As Integer() = {-1, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12}
            monthList = New List(Of DropDownListDate_Data)

            Select Case langId
                Case 1
                    For i = 0 To 12
                        monthData = New DropDownListDate_Data
                        monthData.Text = monthTextEN(i)
                        monthData.Value = monthValueEN(i)
                        monthList.Add(monthData)
                    Next
                Case 2
                    For thaiIndex = 0 To 12
                        monthData = New DropDownListDate_Data
                        monthData.Text = monthTextTH(thaiIndex)
                        monthData.Value = monthValueTH(thaiIndex)
                        monthList.Add(monthData)
                    Next
                ' Any langId other than 1 or 2 falls back to the Thai labels, so the result
                ' matches case 2.
                Case Else
                    For otherIndex = 0 To 12
                        monthData = New DropDownListDate_Data
                        monthData.Text = monthTextTH(otherIndex)
                        monthData.Value = monthValueTH(otherIndex)
                        monthList.Add(monthData)
                    Next
            End Select

            Return monthList
        End Function

        ''' <summary>
        ''' Always offers days 1 to 31, whatever the month or year, so nothing here stops a caller
        ''' from pairing day 31 with a shorter month. Only the placeholder label depends on langID,
        ''' and its Value is -1 in both languages.
        ''' </summary>
        Public Shared Function Day(langID As Integer) As List(Of DropDownListDate_Data)
            Dim emp As DropDownListDate_Data
            Dim dayIndex As Integer
            Dim Day_List As List(Of DropDownListDate_Data) = New List(Of DropDownListDate_Data)
            emp = New DropDownListDate_Data
            If langID = 1 Then
                emp.Text = "-- Day --"
                emp.Value = -1
            Else
                emp.Text = "-- วัน --"
                emp.Value = -1
            End If
            Day_List.Add(emp)
            ' dayIndex is zero-based. Adding 1 gives matching Text and Value from 1 to 31, for 31
            ' entries after the placeholder.
            For dayIndex = 0 To 30 'Loop For Fill Day_List.
                emp = New DropDownListDate_Data
                emp.Text = (dayIndex + 1).ToString
                emp.Value = (dayIndex + 1)
                Day_List.Add(emp)
            Next dayIndex
            Return Day_List
        End Function

    End Class


End Class
