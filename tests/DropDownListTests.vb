Imports Xunit

Public Class DropDownListTests

    <Fact>
    Public Sub DayMonthAndYearListsStartWithPlaceholder()
        ' Language 1 gives English texts. Day returns 32 items: a placeholder at index 0, then
        ' days 1 to 31, so each day's index equals its value.
        Dim days = Shops.DropDownListDate.Day(1)
        Assert.Equal(32, days.Count)
        Assert.Equal("-- Day --", days(0).Text)
        Assert.Equal(31, days(31).Value)
        Dim months = Shops.DropDownListDate.Month(2)
        ' Language 2 gives Thai month names, with January at index 1 after the placeholder.
        Assert.Equal("มกราคม", months(1).Text)
        Assert.Equal(12, months(12).Value)
        ' The years list the current year and the two after it, behind a -1 placeholder value.
        Dim years = Shops.DropDownListDate.Year(1, 1, 2)
        Assert.Equal(New Integer() {-1, Now.Year, Now.Year + 1, Now.Year + 2}, years.Select(Function(y) y.Value).ToArray())
    End Sub

    <Fact>
    Public Sub YearShowsBuddhistEraOnlyInThai()
        ' With 3 as the second argument, the list runs from the current year minus 2 up to plus 1,
        ' four years after the -1 placeholder.
        Dim english = Shops.DropDownListDate.Year(1, 3)
        Dim thai = Shops.DropDownListDate.Year(2, 3)
        Dim years = Enumerable.Range(Now.Year - 2, 4).ToArray()
        Assert.Equal(New Integer() {-1}.Concat(years), english.Select(Function(y) y.Value))
        Assert.Equal(New Integer() {-1}.Concat(years), thai.Select(Function(y) y.Value))
        Assert.Equal(New String() {"-- Year --"}.Concat(years.Select(Function(y) y.ToString())), english.Select(Function(y) y.Text))
        ' Thai differs only in the text, which adds 543 to each year for the Buddhist Era. Value
        ' stays the Gregorian year, so callers read the same numbers in either language.
        Assert.Equal(New String() {"-- ปี --"}.Concat(years.Select(Function(y) (y + 543).ToString())), thai.Select(Function(y) y.Text))
    End Sub

End Class
