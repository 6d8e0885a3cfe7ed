Module Module1

    ''' <summary>
    ''' Writes one fixed-width line per employee until a blank name is entered, then closes the
    ''' file.
    ''' </summary>
    Sub Main()

        ' create employee file

        Dim filePath As String
        Dim myFn As Integer

        ' set up the path to the program's folder

        filePath = My.Application.Info.DirectoryPath & "\empout_fixed_pl.txt"

        ' create the output file
        myFn = FreeFile()
        ' Output mode creates the file, or empties an existing one, on every run. The number from
        ' FreeFile must be released by FileClose.
        FileOpen(myFn, filePath, OpenMode.Output, OpenAccess.Write)

        ' simulates a loop that reads from a database 
        ' that you have opened and that returns employee records
        ' you really don't need to do this in a loop,
        ' but it's more realistic this way 

        ' create/declare a space for the data you want to retrieve
        'Declare variables for holding employee records that are retrieved
        Dim empName As String
        Dim empDeptNum As Integer
        Dim empJobTitle As String
        Dim empHireDate As Date
        Dim empHourlyRate As Single

        ' get the first employee
        empName = GetEmployeeName()

        ' pretend you are reading from a database until you run out of records
        ' In VB you just keep reading and building your string until 
        'you do.Read = False 
        ' it's the same with a loop - it just keeps looping until it 
        'reads the last record

        Do Until empName = "" ' the equivalent of do.read = True 

            ' Each Get function repeats its prompt until the entry passes. The limits there (name
            ' 20, dept 4 digits, title 21, rate up to 99.99) are what keep the TAB columns in the
            ' written line aligned.
            empDeptNum = GetDepartment()
            empJobTitle = GetJobTitle()
            empHireDate = GetHireDate()
            empHourlyRate = GetHourlyRate()

            ' now you write this to the flat file for each row of data
            ' note alignment note sign between sections of data but 
            'notice that text appears between quotes
            ' otherwise the formatting looks odd depending on the 
            'length of the data (variable) item
            ' you see the lengths I assume since I am giving you exact values here.

            PrintLine(myFn, empName, TAB(21), empDeptNum.ToString.PadLeft(4), SPC(5), empJobTitle,
                      TAB(51), Format(empHireDate, "M/d/yyyy"), TAB(61), Format(empHourlyRate, "Standard").PadLeft(5))
            Console.WriteLine("Record was written to the output file.")
            Console.WriteLine("") ' blank line for readability

            'now go get the next employee

            empName = GetEmployeeName()

        Loop

        ' when you are done reading the file close the file
        ' You could also put this in a finally statement in the event you use some kind of database management 
        ' and want to modify this code in the future

        FileClose(myFn)

        'Loop ends when user enters a blank string for an employee name

        Console.WriteLine("")
        Console.WriteLine("File creation complete. Press Enter to close this window.")
        Console.ReadLine()

    End Sub

    Private Function GetEmployeeName() As String
        'get employee name

        Dim isOkay As Boolean
        Dim empName As String

        Do
            'Prompt user to enter employee name
            Console.Write("Enter Employee Name (1-20 characters / nothing to quit): ")
            empName = Console.ReadLine
            ' Trimming first means an entry of only spaces, or the end of input, counts as blank
            ' and ends input. The 20-character limit applies to the trimmed name.
            empName = If(empName, "").Trim()

            'Check employee name 
            isOkay = True

            'Employee name must be less than 21 characters
            If empName.Length > 20 Then
                isOkay = False
                Console.WriteLine("Invalid employee name.")
            End If

        Loop While isOkay = False

        'Return name entered by user 
        Return empName

    End Function

    Private Function GetDepartment() As Integer

        Dim isOkay As Boolean
        Dim empDepartment As String

        Dim cnt As Integer

        Do
            'Prompt user to enter department number
            Console.Write("Enter Dept (1 to 4 digits): ")
            empDepartment = Console.ReadLine
            'Assume data is okay until proven otherwise 
            isOkay = True

            'Department number must be between 1 and 4 digits
            If empDepartment.Length < 1 Or empDepartment.Length > 4 Then

                isOkay = False
            Else

                'Check each character in string to verify that entry consists only of digits
                For cnt = 0 To empDepartment.Length - 1
                    ' Only digits are accepted, so CInt below gets no sign or spaces. With at most
                    ' 4 digits the value fits PadLeft(4).
                    If Char.IsDigit(empDepartment(cnt)) = False Then
                        isOkay = False
                        Exit For
                    End If
                Next

            End If

            'Display message
            If isOkay = False Then
                Console.WriteLine("Invalid department number.")
            End If

        Loop While isOkay = False

        'Return employee department number
        Return CInt(empDepartment)

    End Function

    Private Function GetJobTitle() As String
        'Get job title

        Dim isOkay As Boolean
        Dim empJobTitle As String

        Do
            'Prompt user to enter job title
            Console.Write("Enter Job Title (1 to 21 characters): ")
            empJobTitle = Console.ReadLine

            'Check job title entered by user
            'Job title must be between 1 and 21 characters
            isOkay = True
            ' The title is not trimmed, so spaces count toward the 21. It starts at column 30,
            ' after the dept and five spaces, so 21 characters end at column 50, just before
            ' TAB(51).
            If empJobTitle.Length < 1 Or empJobTitle.Length > 21 Then
                Console.WriteLine("Invalid job title.")
                isOkay = False
            End If

        Loop While isOkay = False

        'Return employee job title
        Return empJobTitle

    End Function

    ''' <summary>
    ''' IsDate and CDate apply the same date rules, so an entry that passes the check converts on
    ''' return.
    ''' </summary>
    Private Function GetHireDate() As Date

        'Get employee hire date

        Dim isOkay As Boolean
        Dim empHireDate As String

        Do
            'Prompt user to enter hire date
            Console.Write("Enter Hire Date (month/day/year): ")
            empHireDate = Console.ReadLine

            'Check hire date entered by user

            isOkay = True

            'Hire date must be a valid date
            If Not IsDate(empHireDate) Then
                Console.WriteLine("Invalid hire date.")
                isOkay = False
            End If

        Loop While isOkay = False

        'Return employee hire date
        Return CDate(empHireDate)

    End Function

    Private Function GetHourlyRate() As Single

        'Get pay rate

        Dim isOkay As Boolean
        Dim empHourlyRate As String

        Do
            'Prompt user to enter employee hourly rate
            Console.Write("Enter Hourly Rate (0 to 99.99): ")
            empHourlyRate = Console.ReadLine

            'Check pay rate
            isOkay = True

            ' CSng is only tested against text that IsNumeric has already accepted as a number, and
            ' tests the same value that is returned.
            If Not IsNumeric(empHourlyRate) Then
                isOkay = False
            Else
                'Hourly rate must not be negative and cannot be more than 99.99
                If CSng(empHourlyRate) < 0 Or CSng(empHourlyRate) > 99.99 Then
                    ' Capping at 99.99 keeps the "Standard" text at most 5 characters: 99.99 gives
                    ' "99.99", and 5 gives "5.00", padded to " 5.00".
                    isOkay = False
                End If
            End If

            If isOkay = False Then
                Console.WriteLine("Invalid hourly rate.")
            End If

        Loop While isOkay = False

        'Return employee hourly rate
        Return CSng(empHourlyRate)

    End Function
End Module
