''' <summary>
''' Text-box subclasses that filter keystrokes or check content when focus leaves, and that hook
''' data-binding Format and Parse events so the bound source receives DBNull instead of an empty or
''' unparseable string. Each SetTextBindings creates one Binding on Text, attaches its conversion
''' handlers, then adds it, so the handlers are in place before the first value is pushed. The date
''' and month boxes keep compact digit strings and insert slashes before parsing. Their focus-loss
''' handlers repeat that parse and blank the text on failure rather than raising.
''' </summary>
Public Class NULLBindText

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器所必需的
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    Public Sub SetTextBindings(ByVal DataSource1 As Object, ByVal DataMember1 As String)
        Dim binding1 As Binding = New Binding("Text", DataSource1, DataMember1)
        AddHandler binding1.Parse, AddressOf Str2Obj
        Me.DataBindings.Add(binding1)
    End Sub

    ''' <summary>
    ''' Empty or missing text becomes DBNull only when the target is not a String, so clearing the
    ''' box writes a null into, say, an Integer column instead of failing conversion; String targets
    ''' keep the empty string.
    ''' </summary>
    Private Sub Str2Obj(ByVal sender As Object, ByVal cevent As ConvertEventArgs)
        If cevent.Value Is Nothing OrElse cevent.Value = "" Then
            If Not cevent.DesiredType Is GetType(String) Then
                cevent.Value = DBNull.Value
            End If
        End If
    End Sub
End Class

Public Class NumTextBox

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器所必需的
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    Private Sub NumTextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Digits pass, and control characters such as Backspace pass so editing still works;
        ' anything else is swallowed by setting Handled.
        If Not char.IsDigit(e.KeyChar) AndAlso Not char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
End Class

Public Class FloatTextBox

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器所必需的
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    Private Sub NumTextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim str As String
        ' Only a digit or "." reaches the Else branch; other control characters pass untouched.
        If Not char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> "." Then
            If Not char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Else
            ' The candidate is the current text plus the key, so "3.1" plus "4" gives "3.14" and
            ' is accepted, while "3.1" plus "." gives "3.1." and is rejected.
            str = Me.Text & e.KeyChar
            If Not IsNumeric(str) AndAlso str <> "" Then
                e.Handled = True
            End If
        End If
    End Sub
End Class

Public Class SimpleDateTextBox

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器所必需的
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    Private Sub NumTextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If Not char.IsDigit(e.KeyChar) AndAlso Not char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Public Sub SetTextBindings(ByVal DataSource1 As Object, ByVal DataMember1 As String)
        Dim binding1 As Binding = New Binding("Text", DataSource1, DataMember1)
        AddHandler binding1.Format, AddressOf Date2Str
        AddHandler binding1.Parse, AddressOf Str2Date
        Me.DataBindings.Add(binding1)
    End Sub

    ''' <summary>
    ''' A Date shows as a four-digit year followed by month and day padded to two digits, so month 3
    ''' becomes "03"; any non-Date value, DBNull included, is displayed as DBNull.
    ''' </summary>
    Private Sub Date2Str(ByVal sender As Object, ByVal cevent As ConvertEventArgs)
        If Not IsDBNull(cevent.Value) AndAlso TypeOf (cevent.Value) Is Date Then
            With cevent.Value
                cevent.Value = .Year.ToString & .Month.ToString.PadLeft(2, "0"c) & _
                    .Day.ToString.PadLeft(2, "0"c)
            End With
        Else
            cevent.Value = DBNull.Value
        End If
    End Sub

    ''' <summary>
    ''' Only exactly eight characters are parsed; any other length, or any parse failure, stores
    ''' DBNull instead of throwing.
    ''' </summary>
    Private Sub Str2Date(ByVal sender As Object, ByVal cevent As ConvertEventArgs)
        With cevent.Value
            If .Length <> 8 Then
                cevent.Value = DBNull.Value : Exit Sub
            End If
            Dim sb As New System.Text.StringBuilder(CStr(cevent.Value))
            Try
                sb.Insert(4, "/"c)
                ' The index is 7, not 6, because the first slash already shifted the text, giving
                ' yyyy/MM/dd.
                sb.Insert(7, "/"c)
                cevent.Value = Date.Parse(sb.ToString)
            Catch ex As Exception
                cevent.Value = DBNull.Value
            End Try
        End With
    End Sub

    ''' <summary>
    ''' The parsed date is discarded; this only tests validity, so wrong-length or unparseable text
    ''' is cleared and an empty box is the only failing state left after leaving.
    ''' </summary>
    Private Sub SimpleDateTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        If Text.Length <> 8 Then
            Text = String.Empty
            Exit Sub
        End If
        Try
            Dim tmpDate As String
            tmpDate = Text.Insert(4, "/")
            tmpDate = tmpDate.Insert(7, "/")
            Dim d As Date = Date.Parse(tmpDate)
        Catch ex As Exception
            Text = String.Empty
        End Try

    End Sub
End Class

Public Class SimpleMonthTextBox

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器所必需的
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    Private Sub NumTextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If Not char.IsDigit(e.KeyChar) AndAlso Not char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Public Sub SetTextBindings(ByVal DataSource1 As Object, ByVal DataMember1 As String)
        Dim binding1 As Binding = New Binding("Text", DataSource1, DataMember1)
        AddHandler binding1.Format, AddressOf Date2Str
        AddHandler binding1.Parse, AddressOf Str2Date
        Me.DataBindings.Add(binding1)
    End Sub

    ''' <summary>
    ''' Shows year plus two-digit month; unlike the date box, a missing value displays as an empty
    ''' string.
    ''' </summary>
    Private Sub Date2Str(ByVal sender As Object, ByVal cevent As ConvertEventArgs)
        If Not IsDBNull(cevent.Value) AndAlso TypeOf (cevent.Value) Is Date Then
            With cevent.Value
                cevent.Value = .Year.ToString & .Month.ToString.PadLeft(2, "0"c)
            End With
        Else
            cevent.Value = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Six characters get one slash after the year, giving yyyy/MM for Date.Parse; other lengths or
    ''' failures store DBNull.
    ''' </summary>
    Private Sub Str2Date(ByVal sender As Object, ByVal cevent As ConvertEventArgs)
        With cevent.Value
            If .Length <> 6 Then
                cevent.Value = DBNull.Value : Exit Sub
            End If
            Dim sb As New System.Text.StringBuilder(CStr(cevent.Value))
            Try
                sb.Insert(4, "/"c)
                cevent.Value = Date.Parse(sb.ToString)
            Catch ex As Exception
                cevent.Value = DBNull.Value
            End Try
        End With
    End Sub

    Private Sub SimpleMonthTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        If Text.Length <> 6 Then
            Text = String.Empty
            Exit Sub
        End If
        Try
            Dim tmpDate As String
            tmpDate = Text.Insert(4, "/")
            ' Adds a day of 01 so the check parses a full date.
            tmpDate &= "/01"
            Dim d As Date = Date.Parse(tmpDate)
        Catch ex As Exception
            Text = String.Empty
        End Try

    End Sub
End Class

Public Class PeoPleSFZIDTextBox

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器所必需的
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    ''' <summary>
    ''' Reduces the input to 17 characters, requires them numeric, reads positions 7-14 as year,
    ''' month and day, and requires a real date that is not in the future and not more than 140
    ''' years back. For 18 characters the last one must also match a weighted checksum.
    ''' </summary>
    Private Function IDCheck(ByVal tmpID As String) As Boolean
        Dim str17Digits As String, bValid As Boolean
        bValid = True
        Dim strCheckChars As String()
        Dim strWeights() As String
        ' Indexed by the weighted sum mod 11, so "X" sits at index 2.
        strCheckChars = Split("1,0,X,9,8,7,6,5,4,3,2", ",")
        strWeights = Split("7,9,10,5,8,4,2,1,6,3,7,9,10,5,8,4,2", ",")
        ' Only lengths 15 and 18 get past this test.
        If (Len(tmpID) < 15) Or (Len(tmpID) = 16) Or (Len(tmpID) = 17) Or (Len(tmpID) > 18) Then
            bValid = False
            Return bValid
        ElseIf Len(tmpID) = 18 Then
            str17Digits = Mid(tmpID, 1, 17)
        ElseIf Len(tmpID) = 15 Then
            str17Digits = tmpID
            ' Inserting "19" after the first six characters gives a 15-character input a
            ' four-digit year at positions 7-10, matching the 18-character layout.
            str17Digits = str17Digits.Substring(0, 6) & "19" & Mid(str17Digits, 7, 9)
        End If
        If Not IsNumeric(str17Digits) Then
            bValid = False
            Return bValid
        End If
        Dim year, month, day
        Dim tmpbday As String
        year = CInt(Mid(str17Digits, 7, 4))
        month = CInt(Mid(str17Digits, 11, 2))
        day = CInt(Mid(str17Digits, 13, 2))
        tmpbday = Trim(year) & "-" & Trim(month) & "-" & Trim(day)
        ' IsDate rejects combinations such as month 13 or day 30 of month 2 before the range
        ' checks run.
        If Not IsDate(tmpbday) Then bValid = False : GoTo n

        ' date check
        If DateDiff("yyyy", Now, tmpbday) < -140 Or CDate(tmpbday) > Now Then
            bValid = False : GoTo n
        End If
        If month > 12 Or day > 31 Then bValid = False : GoTo n

        ' The 18th character must match the check character derived from the weighted first 17 digits.
        If Len(tmpID) = 18 Then
            Dim sum As Integer = 0
            For i As Integer = 0 To 16
                sum += CInt(Mid(str17Digits, i + 1, 1)) * CInt(strWeights(i))
            Next
            ' Example: a sum of 100 gives 100 mod 11 = 1, so the 18th character must be "0"; UCase
            ' lets a lowercase "x" match.
            If UCase(Mid(tmpID, 18, 1)) <> strCheckChars(sum Mod 11) Then bValid = False : GoTo n
        End If

        bValid = True
n:      Return bValid

    End Function

    ''' <summary>
    ''' An exception during the check is treated like a failed check, and both cases clear the text.
    ''' </summary>
    Private Sub PeopleSFZIDTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        Try
            If Not IDCheck(Text) Then
                Text = String.Empty
            End If
        Catch ex As Exception
            Text = String.Empty
        End Try
    End Sub
End Class

Public Class EmailTextBox

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器所必需的
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    Private Sub EmailTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        Try
            ' Text is kept only when "@" is past index 0 and not after the last "."; with "@" at
            ' index 3 and the last dot at index 6 it stays, while a leading "@" or no dot at all
            ' (LastIndexOf gives -1) clears it.
            If Not (Text.IndexOf("@") > 0 AndAlso Text.IndexOf("@") <= Text.LastIndexOf(".")) Then
                Text = String.Empty
            End If
        Catch ex As Exception
            Text = String.Empty
        End Try
    End Sub
End Class
