Imports ValreRa.NetzFrame.Data
Imports ValreRa.NetzFrame.Data.Memory

Public Class StringZTests

    <Fact> Public Sub TrimsSubstringsAndTestsText()
        Dim z As New StringZ
        ' A string of only spaces trims to "". TrimLeft and TrimRight drop the given count of
        ' characters, and Substr starts at zero, so ("abcdef", 1, 3) gives "bcd".
        Assert.Equal("a b", z.Trim("  a b  "))
        Assert.Equal("", z.Trim("   "))
        Assert.Equal("cdef", z.TrimLeft("abcdef", 2))
        Assert.Equal("abcd", z.TrimRight("abcdef", 2))
        Assert.Equal("bcd", z.Substr("abcdef", 1, 3))
        ' NextWord gives the word after the given one, "bar" after "foo", and "" when the word is
        ' absent.
        Assert.Equal("bar", z.NextWord("foo bar baz", "foo"))
        Assert.Equal("", z.NextWord("foo bar baz", "quux"))
        ' Only the last dotted part is removed, so "report.final.txt" becomes "report.final".
        Assert.Equal("report.final", z.RemoveLastDotString("report.final.txt"))
        Assert.True(z.IsAllNumbersAndLetters("ab12"))
        Assert.False(z.IsAllNumbersAndLetters("ab-12"))
        Assert.False(z.IsAllLetters("ab1"))
        ' The dot in "1.5" is not a digit, so the text does not count as all numbers.
        Assert.False(z.IsAllNumbers("1.5"))
    End Sub

End Class

Public Class ArrayAndGuidTests

    <Fact> Public Sub MatchTellsWhereEachEntryStands()
        ' "a" is only in the first array (NotInArray2), "b" is in both (Matched) and "c" is only
        ' in the second (NotInArray1).
        Dim m As Cortex = New ArrayZ().Match(New String() {"a", "b"}, New String() {"b", "c"})
        Assert.Equal(ArrayZ.MatchResult.NotInArray2, m("a"))
        Assert.Equal(ArrayZ.MatchResult.Matched, m("b"))
        Assert.Equal(ArrayZ.MatchResult.NotInArray1, m("c"))
        Assert.Equal(1, ArrayZ.Find("b", New String() {"a", "b"}))
        Assert.Equal(-1, ArrayZ.Find("z", New String() {"a", "b"}))
        ' With True, the padded " a " at index 0 is found for "a". Found on Nothing gives False
        ' rather than throwing.
        Assert.Equal(0, ArrayZ.Find("a", New String() {" a "}, True))
        Assert.False(ArrayZ.Found("a", Nothing))
    End Sub

    <Fact> Public Sub GuidTextIsValidatedByItsGroups()
        Assert.True(GuidZ.ValidAsString(Guid.NewGuid.ToString))
        ' Braces are refused, as are a first group of seven characters and a "g" that is not hex.
        Assert.False(GuidZ.ValidAsString("{" & Guid.NewGuid.ToString & "}"))
        Assert.False(GuidZ.ValidAsString("0000000-00000-0000-0000-000000000000"))
        Assert.False(GuidZ.ValidAsString("g0000000-0000-0000-0000-000000000000"))
        Assert.Equal(8, GuidZ.Short.Length)
    End Sub

    <Fact> Public Sub ConvertZTypesTextAndFormatsMonthYear()
        Assert.Equal(42, ConvertZ.StringToTypedValue("Int32", "42"))
        ' The type name "boolean" is accepted in lowercase. A two-digit year makes
        ' MonthYearToString give "Error".
        Assert.Equal(True, ConvertZ.StringToTypedValue("boolean", "true"))
        Dim my As MonthYear
        my.Month = "07" : my.Year = "2027"
        Assert.Equal("07/2027", ConvertZ.MonthYearToString(my))
        my.Year = "27"
        Assert.Equal("Error", ConvertZ.MonthYearToString(my))
    End Sub

    <Fact> Public Sub UnknownTypeIsReportedThroughTheErrorReport()
        ' An unknown type name gives Nothing, and the failure is written to ErrorReport rather
        ' than thrown.
        Assert.Null(ConvertZ.StringToTypedValue("float", "1"))
        Assert.Contains("Case Type.ToLower error.", ErrorReport.Read())
    End Sub

End Class

Public Class CheckAndCollectionTests

    <Fact> Public Sub EmailAndMoneyAreChecked()
        Dim c As New Validation.Check
        ' Surrounding spaces are accepted, while blank text and a missing domain get their own
        ' messages.
        Assert.True(c.EmailAddress(" some.one@mail.example.com ").Succeeded)
        Assert.True(c.EmailAddress("office@mail.example").Succeeded)
        Assert.Equal("Email address is not valid.", c.EmailAddress("someone@").Message)
        Assert.Equal("Email address must not be blank.", c.EmailAddress("  ").Message)
        Assert.True(c.Money("12.50").Succeeded)
        ' "12" has no decimal point. "1a.50" and "1e2.50" hold characters that are not digits, so
        ' both are refused.
        Assert.Equal("Money format is not valid.", c.Money("12").Message)
        Assert.Equal("Money must be all digits with a decimal point.", c.Money("1a.50").Message)
        Assert.False(c.Money("1e2.50").Succeeded)
    End Sub

    <Fact> Public Sub FindReturnsTheEntryHoldingThePartOrRaisesNotFound()
        Dim b As New Collections0.Base
        b.Add("TX,Texas")
        b.Add("NY,New York")
        Dim missed As Boolean
        AddHandler b.NotFound, Sub() missed = True
        ' Find matches a whole comma-separated part, so "New York" finds "NY,New York". "New"
        ' matches no part, gives Nothing and raises NotFound.
        Assert.Equal("NY,New York", b.Find("New York"))
        Assert.False(missed)
        Assert.Null(b.Find("New"))
        Assert.True(missed)
    End Sub

End Class

Public Class CortexTests

    <Fact> Public Sub StoresAndWalksEntriesInKeyOrder()
        Dim c As New Cortex(Cortex.SortType.Decending)
        c.Add("b", 2)
        c.Add("a", 1)
        c.Add("c", 3)
        Assert.Equal(2, c("b"))
        ' With the descending sort, keys list as c, b, a, and the GoTop/NextItem/EOC walk gives 3,
        ' 2, 1. Setting Sort to SortedByKey re-orders the key list to a, b, c.
        Assert.Equal(New String() {"c", "b", "a"}, c.KeyList)
        Dim seen As New List(Of Object)
        c.GoTop()
        While Not c.EOC
            seen.Add(c.NextItem().Ob)
        End While
        Assert.Equal(New Object() {3, 2, 1}, seen.ToArray)
        c.Sort = Cortex.SortType.SortedByKey
        Assert.Equal(New String() {"a", "b", "c"}, c.KeyList)
        Assert.True(c.ObExists("a"))
        c.Remove("a")
        Assert.False(c.KeyExists("a"))
    End Sub

    <Fact> Public Sub AddOverwritesOnlyWhenAsked()
        Dim c As New Cortex
        Assert.True(c.Add("k", "one"))
        ' A second Add on an existing key returns False and keeps "one" unless the third argument
        ' is True.
        Assert.False(c.Add("k", "two"))
        Assert.Equal("one", c("k"))
        Assert.True(c.Add("k", "two", True))
        Assert.Equal("two", c("k"))
        ' The first key-less Add gets key "1". After "k" is removed, the next key-less Add gets
        ' "2", because "1" is still taken.
        Assert.True(c.Add("three"))
        Assert.Equal("three", c("1"))
        ' A key-less add after a removal takes a number still free.
        c.Remove("k")
        Assert.True(c.Add("four"))
        Assert.Equal("four", c("2"))
    End Sub

    <Fact> Public Sub ItemSetterStompsAndKeyChangesAreRelayed()
        Dim c As New Cortex
        Dim stomped As String = Nothing, changed As String = Nothing
        AddHandler c.NeuronStomp, Sub(k) stomped = k
        AddHandler c.ItemKeyChanged, Sub(n, o) changed = o & ">" & n
        Dim n1 As New Neuron
        n1.Key = "a" : n1.Ob = 1
        c.Item("a") = n1
        Dim n2 As New Neuron
        n2.Key = "a" : n2.Ob = 2
        ' Setting a second neuron with key "a" raises NeuronStomp with "a", and the new value 2
        ' replaces the old.
        c.Item("a") = n2
        Assert.Equal("a", stomped)
        Assert.Equal(2, c("a"))
        ' Renaming the replaced neuron is still relayed as old>new, "a>z".
        n1.Key = "z"
        Assert.Equal("a>z", changed)
    End Sub

    <Fact> Public Sub AllSelectedGathersEachSelectedEntryOnce()
        Dim c As New CortexSelect(Cortex.SortType.Ascending)
        c.Add("a", 1)
        c.Add("b", 2)
        c.Add("c", 3, True)
        ' The key-less Add gets key "3", which the test selects along with "a" and "c".
        c.Add(4)
        c("a").Selected = True
        c("c").Selected = True
        c("3").Selected = True
        Dim all As Cortex = c.AllSelected
        ' The keys are sorted before comparing, so only the set of selected entries is asserted,
        ' not their order. Deselecting all three leaves AllSelected empty.
        Assert.Equal(New String() {"3", "a", "c"}, all.KeyList.OrderBy(Function(k) k).ToArray)
        c("a").Selected = False
        c("c").Selected = False
        c("3").Selected = False
        Assert.Equal(0, c.AllSelected.Count)
    End Sub

End Class
