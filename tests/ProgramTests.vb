''' <summary>
''' Runs the built program under Mono as a user does: types lines into its standard input, then
''' reads what it printed and the file it wrote in its own folder. Each test has its own copy of
''' the program in a folder of its own.
''' </summary>
Public Class ProgramTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a fresh uniquely named temporary folder, which holds the program's copy and
    ''' the file it writes; Dispose removes the folder and everything in it.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateTempSubdirectory("empout").FullName
    Private output As String
    Private exitCode As Integer

    Public Sub New()
        File.Copy(Path.Combine(AppContext.BaseDirectory, "ConsoleApplication1.exe"), Path.Combine(folder, "ConsoleApplication1.exe"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>Types each line, then Enter at the closing prompt; returns the file's lines.</summary>
    Private Function Run(ParamArray lines As String()) As String()
        ' The working directory is the system temp path, not the folder, so finding the output
        ' file in the folder shows that the program writes beside its own executable.
        Dim start As New ProcessStartInfo("mono", {Path.Combine(folder, "ConsoleApplication1.exe")}) With {
            .WorkingDirectory = Path.GetTempPath(),
            .RedirectStandardInput = True,
            .RedirectStandardOutput = True}
        start.Environment("MONO_IOMAP") = "all"
        Using program = Process.Start(start)
            ' Stdout is read from the start so the program cannot stall on a full output pipe
            ' while input is still being written.
            Dim printed = program.StandardOutput.ReadToEndAsync()
            ' A final LF ends the last line, and one more is the Enter at the closing prompt;
            ' Run("   ") sends "   \n\n".
            program.StandardInput.Write(String.Join(vbLf, lines) & vbLf & vbLf)
            program.StandardInput.Close()
            ' After 20 seconds the process tree is killed; the stream then closes, so the read can
            ' finish and its text can go into the failure message.
            If Not program.WaitForExit(20000) Then
                program.Kill(True)
                Assert.Fail("The program did not end; it printed: " & printed.Result)
            End If
            output = printed.Result
            exitCode = program.ExitCode
        End Using
        Return File.ReadAllLines(Path.Combine(folder, "empout_fixed_pl.txt"))
    End Function

    Private Function Count(text As String) As Integer
        ' Each non-overlapping match removed shortens the text by its length: 3 matches of a
        ' 5-character text cut 15, and 15 \ 5 = 3. The text must not be empty.
        Return (output.Length - output.Replace(text, "").Length) \ text.Length
    End Function

    <Fact>
    Public Sub RecordsBecomeAlignedLinesAndEachRunStartsTheFileAfresh()
        Dim written = Run("Alice Smith", "12", "Clerk", "3/4/2020", "12.5",
                          "Bob", "7", "Manager", "12/31/1999", "8",
                          "")
        ' Columns: name left in 20, dept right in 4, five spaces, title left in 21, date left in
        ' 10, rate right in 5 with two decimals.
        Assert.Equal({"Alice Smith           12     Clerk                3/4/2020  12.50",
                      "Bob                    7     Manager              12/31/1999 8.00"}, written)
        Assert.Equal(2, Count("Record was written to the output file."))

        ' Only Carol appears, so a second run replaces the file rather than adding to it.
        written = Run("Carol", "305", "Cook", "1/15/2021", "20", "")
        Assert.Equal({"Carol                305     Cook                 1/15/2021 20.00"}, written)
    End Sub

    <Fact>
    Public Sub EachFieldIsAskedAgainUntilItsEntryPasses()
        ' A 21-character name, "", "12a", "12345", a 22-character title, 2/30/2020, "abc", "100",
        ' "-1" and "1,000" are rejected. The extra name prompt is the closing empty entry.
        Dim written = Run("Abcdefghijklmnopqrstu", "Dan",
                          "", "12a", "12345", "42",
                          "", "Abcdefghijklmnopqrstuv", "Driver",
                          "2/30/2020", "5/6/2007",
                          "abc", "100", "-1", "1,000", "9.5",
                          "")
        Assert.Equal({"Dan                   42     Driver               5/6/2007   9.50"}, written)
        Assert.Equal(1, Count("Invalid employee name."))
        Assert.Equal(3, Count("Invalid department number."))
        Assert.Equal(2, Count("Invalid job title."))
        Assert.Equal(1, Count("Invalid hire date."))
        Assert.Equal(4, Count("Invalid hourly rate."))
        Assert.Equal(3, Count("Enter Employee Name"))
        Assert.Equal(4, Count("Enter Dept"))
        Assert.Equal(3, Count("Enter Job Title"))
        Assert.Equal(2, Count("Enter Hire Date"))
        Assert.Equal(5, Count("Enter Hourly Rate"))
    End Sub

    <Fact>
    Public Sub ANameOfOnlySpacesEndsTheRunWithAnEmptyFile()
        Assert.Empty(Run("   "))
        Assert.Contains("File creation complete. Press Enter to close this window.", output)
        Assert.Equal(0, exitCode)
    End Sub

    <Fact>
    Public Sub EntriesAtTheLimitsPassAndStayInTheirColumns()
        ' Widest passing values fill their columns exactly, so neighbours touch with no gap; the
        ' title's trailing space is kept.
        Dim written = Run("Abcdefghijklmnopqrst", "1234", "Abcdefghijklmnopqrstu", "12/31/1999", "99.99",
                          "Eve", "0", "Abcdefghijklmnopqrst ", "1/1/2000", "0",
                          "")
        Assert.Equal({"Abcdefghijklmnopqrst1234     Abcdefghijklmnopqrstu12/31/199999.99",
                      "Eve                    0     Abcdefghijklmnopqrst 1/1/2000   0.00"}, written)
        Assert.DoesNotContain("Invalid", output)
    End Sub
End Class
