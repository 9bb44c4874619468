' Strings, date and time, conversions.
Public Class TextTests

    Private ReadOnly Library As New DBP_NETLIB.DBP_NETLIB

    <Fact>
    Sub StringFunctions()
        ' Both searches are 1-based: the first "c" is at position 3 and the last at position 6.
        Assert.Equal(3, Library.str_InStr("abcabc", "c"))
        Assert.Equal(6, Library.str_InStrRev("abcabc", "c"))
        Assert.Equal("World", Library.str_Mid("Hello World", 7, 5))
        ' A limit of 2 stops after one split and leaves "b,c" whole.
        Assert.Equal({"a", "b,c"}, Library.str_Split("a,b,c", ",", 2))
        Assert.Equal("a-b-c", Library.str_Replace("a b c", " ", "-"))
        Assert.Equal("ABC", Library.str_ChangeCase("AbC", 1))
        Assert.Equal("He", Library.str_Left("Hello", 2))
        Assert.Equal("lo", Library.str_Right("Hello", 2))
        ' Starting at 0-based index 1, three characters ("ell") are removed, leaving "Ho".
        Assert.Equal("Ho", Library.str_Remove("Hello", 1, 3))
        Assert.Equal("000TEST", Library.str_PadLeft("TEST", "0", 7))
        Assert.Equal("TEST000", Library.str_PadRight("TEST", "0", 7))
        ' The insert goes at 0-based index 3, after "Hel".
        Assert.Equal("Hel-lo", Library.str_Insert("Hello", 3, "-"))
    End Sub

    <Fact>
    Sub StringDefaultsForLengthLimitDelimiterAndCase()
        ' A length of 0 takes the rest of the string.
        Assert.Equal("World", Library.str_Mid("Hello World", 7, 0))
        ' An empty delimiter splits on spaces, and a limit of 0 means no limit.
        Assert.Equal({"a", "b", "c"}, Library.str_Split("a b c", "", 0))
        Assert.Equal("abc", Library.str_ChangeCase("AbC", 0))
        ' 0 gives lower case, 1 upper case, and 2 leaves the text unchanged.
        Assert.Equal("AbC", Library.str_ChangeCase("AbC", 2))
    End Sub

    <Fact>
    Sub DateAndTimeAreNow()
        ' One second earlier, because the parts read back are truncated to whole seconds.
        Dim Before As Date = Now.AddSeconds(-1)
        Dim Told As New Date(Library.dt_GetYear(), Library.dt_GetMonth(), Library.dt_GetDay(),
                             Library.dt_GetHour(), Library.dt_GetMinute(), Library.dt_GetSecond())
        Assert.InRange(Told, Before, Now)
        Assert.InRange(CDate(Library.dt_GetNow()), Before, Now)
    End Sub

    <Fact>
    Sub ConversionsAndNumberFormat()
        Assert.Equal(42, Library.tc_StrToInt("42"))
        Assert.Equal("42", Library.tc_IntToStr(42))
        Assert.Equal(2.5F, Library.tc_StrToFlt("2.5"))
        ' Three integer digits, zero-padded, and two decimals: 3.14159 becomes "003.14", and 12.4
        ' with no decimals becomes "012".
        Assert.Equal("003.14", Library.tc_FormatNum(3.14159, 3, 2))
        Assert.Equal("012", Library.tc_FormatNum(12.4, 3, 0))
    End Sub

End Class
