''' <summary>
''' Checks the string helpers, the multi-array sorts and the child-process runner on small
''' hand-checked inputs. LineParser3 splits every field when n is 0, keeps only n fields otherwise,
''' and hands the count back in n. The sort tests build rows from a seeded Random and compare each
''' array with a LINQ ordering, so any row split across arrays shows. The process run sits on a task
''' with a time limit, so a stalled child fails instead of hanging.
''' </summary>
Public Class StrUtilSortTests
    <Fact>
    Public Sub LineParser3SplitsTrimsAndLimitsFields()
        Dim sParts() As String = Nothing, n As Integer = 0
        ' Leading, trailing and repeated spaces yield no empty fields.
        mStrUtil.LineParser3("  a   b  c ", n, sParts, " ")
        Assert.Equal({"a", "b", "c"}, sParts)
        Assert.Equal(3, n)
        n = 2
        mStrUtil.LineParser3("a b c", n, sParts, " ")
        Assert.Equal({"a", "b"}, sParts)
        Assert.Equal(2, n)
        n = 0
        ' With a comma, the empty field between two commas is kept and " 13" is trimmed to "13".
        mStrUtil.LineParser3("12, 13,,40", n, sParts, ",")
        Assert.Equal({"12", "13", "", "40"}, sParts)
        Assert.Equal(4, n)
    End Sub

    <Fact>
    Public Sub NumberAndTextColumnsHaveExactWidths()
        Assert.Equal("    3.14", mStrUtil.NF(3.14159, 8, 2))
        Assert.Equal("   -8", mStrUtil.NFInt(-7.6, 5))
        Assert.Equal("abc  ", mStrUtil.FmtStr("abc", 5))
        Assert.Equal("   12", mStrUtil.FmtStr(12, 5, False))
        ' A width below the text's length cuts it to its first four characters.
        Assert.Equal("abcd", mStrUtil.FmtStr("abcdef", 4, False))
        Assert.Equal({vbCrLf, vbLf, vbCr}, {"a" & vbCrLf & "b", "a" & vbLf & "b", "a" & vbCr & "b"}.Select(AddressOf mStrUtil.GetLineEnd))
    End Sub

    ''' <summary>
    ''' Sort3Array2Criteria to Sort6Array2Criteria sort on Array1 by QuickSort3ArrayA to
    ''' QuickSort6ArrayA, then each run of equal keys on Array2 by BubbleSort2ArrayA to
    ''' BubbleSort5ArrayA; every row must stay whole.
    ''' </summary>
    <Fact>
    Public Sub SortsOrderByTwoKeysAndCarryTheRows()
        Dim r As New Random(7)
        For nArrays As Integer = 3 To 6
            Dim N As Integer = 40
            ' Key 1 repeats; key 2 is unique, so the order is fixed; the other arrays name the row.
            Dim Rows = Enumerable.Range(0, N).Select(Function(i) New Double() {r.Next(5), r.NextDouble(), i, -i, i * 2, i * 3}.Take(nArrays).ToArray()).ToList()
            Dim A = Enumerable.Range(0, nArrays).Select(Function(c) CObj(Rows.Select(Function(row) row(c)).ToArray())).ToArray()
            Select Case nArrays
                Case 3 : XuSortRank.Sort3Array2Criteria(A(0), A(1), A(2), N)
                Case 4 : XuSortRank.Sort4Array2Criteria(A(0), A(1), A(2), A(3), N)
                Case 5 : XuSortRank.Sort5Array2Criteria(A(0), A(1), A(2), A(3), A(4), N)
                Case 6 : XuSortRank.Sort6Array2Criteria(A(0), A(1), A(2), A(3), A(4), A(5), N)
            End Select
            Dim Expected = Rows.OrderBy(Function(row) row(0)).ThenBy(Function(row) row(1)).ToList()
            For c As Integer = 0 To nArrays - 1
                Assert.Equal(Expected.Select(Function(row) row(c)), DirectCast(A(c), Double()))
            Next
        Next
    End Sub

    <Fact>
    Public Sub BubbleSortKeepsTheOrderOfEqualKeys()
        Dim Keys As Object = New Integer() {2, 1, 2, 1, 0}
        Dim Names As Object = New String() {"a", "b", "c", "d", "e"}
        ' Positions 0 to 4 are sorted; the two 1s keep b before d and the two 2s keep a before c.
        XuSortRank.BubbleSort2ArrayA(Keys, Names, 0, 4)
        Assert.Equal({0, 1, 1, 2, 2}, DirectCast(Keys, Integer()))
        Assert.Equal({"e", "b", "d", "a", "c"}, DirectCast(Names, String()))
    End Sub

    <Fact>
    Public Sub MergeKeepsOneCopyOfASharedEntryAndNoEmptySlots()
        Assert.Equal({"a", "b", "c", "d"}, XuSortRank.MergeTwoSortedStrArray({"a", "b", "c"}, 3, {"b", "d"}, 2))
    End Sub

    <Fact>
    Public Sub RunExeAndWaitReadsAChildThatFillsBothPipes()
        ' 200 kB to standard error before any output: more than a pipe holds.
        Dim sOut As String = "", sErr As String = ""
        ' The child fills standard error with 200000 bytes of e before its one output line; a
        ' reader that drained one pipe only would leave it blocked, and the 20-second wait turns
        ' that into a failure.
        Dim Run = Threading.Tasks.Task.Run(Function() mConsole.RunExeAndWait("/bin/sh", "-c ""head -c 200000 /dev/zero | tr '\0' e >&2; echo out""", "/", True, True, sOut, sErr))
        Assert.True(Run.Wait(20000))
        Assert.Equal("out" & vbLf, sOut)
        Assert.Equal(200000, sErr.Length)
    End Sub
End Class
