Imports System.IO
Imports Microsoft.Win32
Imports Mono.Data.Sqlite
Imports Xunit

' Runs the job as a user does: the per-user registry names the folder, Button1 on a shown Form1 is
' clicked, the box that follows is read and closed, and the stand-in database is read back.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' The job reads the folder from this per-user key's AlbenorPublicPath value, so each test that
    ''' changes or deletes it relies on Dispose to put it back.
    ''' </summary>
    Private Const KeyPath As String = "Software\VB and VBA Program Settings\cpo.ini\OptionsDataFile"
    Private Const Failure As String = "Insert Data in Access"
    Private Shared ReadOnly Codes As String() = {
        "G56.03", "G56.13", "G56.23", "G56.33", "G56.43", "G56.83", "G56.93", "G57.03", "G57.13", "G57.23", "G57.33",
        "G57.43", "G57.53", "G57.63", "G57.73", "M21.611", "M21.612", "M21.619", "M21.621", "M21.622", "M21.629",
        "M25.541", "M25.542", "M25.549", "M26.601", "M26.602", "M26.603", "M26.609", "M26.611", "M26.612", "M26.613",
        "M26.619", "M26.621", "M26.622", "M26.623", "M26.629", "M26.631", "M26.632", "M26.633", "M26.639", "M50.020",
        "M50.021", "M50.022", "M50.023", "M50.120", "M50.121", "M50.122", "M50.123", "M50.220", "M50.221", "M50.222",
        "M50.223", "M50.320", "M50.321", "M50.322", "M50.323", "M50.820", "M50.821", "M50.822", "M50.823", "M50.920",
        "M50.921", "M50.922", "M50.923"}

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly database As String = Path.Combine(folder, "Main", "cs_pub.mdb")
    ''' <summary>
    ''' Read before the constructor overwrites the value; Nothing means there was no value to
    ''' restore, so Dispose deletes the key instead.
    ''' </summary>
    Private ReadOnly previous As Object = Registry.GetValue("HKEY_CURRENT_USER\" & KeyPath, "AlbenorPublicPath", Nothing)

    Public Sub New()
        Directory.CreateDirectory(Path.GetDirectoryName(database))
        ' The first Scalar call opens the database path, creating the file, and runs the schema
        ' script copied beside the test binaries.
        Scalar(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cs_pub.sql")))
        For Each code In {"M26.60", "M50.92", "J45.909"}
            ' @p0 fills both Id and Icd, so each seeded row is keyed by its own code.
            Scalar("INSERT INTO tblDiagnosis (Id, Icd, Status) VALUES (@p0, @p0, @p1)", code, "Active")
        Next
        SetFolder(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If previous Is Nothing Then
            ' The False argument keeps a key that is already gone from throwing.
            Registry.CurrentUser.DeleteSubKeyTree(KeyPath, False)
        Else
            SetFolder(previous)
        End If
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub ClickWritesTheCodesAndRetiresTheirParents()
        ' A successful click shows exactly one box, and its caption is empty.
        Assert.Equal({""}, ClickButton1())
        For Each code In Codes
            Assert.Equal("Active", Status(code))
        Next
        ' The 64 codes in Codes each gain an Active row with a non-empty Brief and Narrative.
        Assert.Equal(64L, CLng(Scalar("SELECT COUNT(*) FROM tblDiagnosis WHERE Status = @p0 AND Brief <> '' AND Narrative <> ''", "Active")))
        Assert.Equal("Pain in joints of unspecified hand", Scalar("SELECT Narrative FROM tblDiagnosis WHERE Icd = @p0", "M25.549"))
        Assert.Equal("Inactive", Status("M26.60"))
        Assert.Equal("Inactive", Status("M50.92"))
        Assert.Equal("Active", Status("J45.909"))
    End Sub

    <Fact>
    Public Sub EachFailureShowsTheBoxAndWritesNothingMore()
        Registry.CurrentUser.DeleteSubKeyTree(KeyPath, False)
        Assert.Equal({Failure}, ClickButton1())
        Registry.CurrentUser.CreateSubKey(KeyPath).Dispose()
        Assert.Equal({Failure}, ClickButton1())
        ' Neither failure wrote anything: only the 3 seeded rows remain.
        Assert.Equal(3L, CLng(Scalar("SELECT COUNT(*) FROM tblDiagnosis")))

        Dim elsewhere = Path.Combine(folder, "elsewhere")
        SetFolder(elsewhere)
        Assert.Equal({Failure}, ClickButton1())
        ' A folder with no database fails without creating the file there.
        Assert.False(File.Exists(Path.Combine(elsewhere, "Main", "cs_pub.mdb")))

        SetFolder(folder)
        Assert.Equal({""}, ClickButton1())
        ' With the database already filled, M26.60 is set back to Active before a second click.
        Scalar("UPDATE tblDiagnosis SET Status = @p1 WHERE Icd = @p0", "M26.60", "Active")
        Assert.Equal({Failure}, ClickButton1())
        ' That click fails and adds nothing: 3 seeded plus 64 written stays 67, and neither
        ' parent's status changes.
        Assert.Equal(67L, CLng(Scalar("SELECT COUNT(*) FROM tblDiagnosis")))
        Assert.Equal("Active", Status("M26.60"))
        Assert.Equal("Inactive", Status("M50.92"))
    End Sub

    ' Shows Form1, clicks Button1 and returns the caption of each box that the click showed; a
    ' timer on this thread closes each box, as a user's OK would.
    Private Function ClickButton1() As String()
        Dim captions As New List(Of String)
        ' Button1's box runs its own message loop, and this Windows Forms timer ticks inside that
        ' loop, so PerformClick can return.
        Using form As New InsertICDCODETOMSACCESS1.Form1(), timer As New Timer() With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    ' OpenForms is copied first, because closing a box changes the collection
                    ' during the loop.
                    For Each box As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                        If box IsNot form Then
                            ' An empty caption is recorded as "", which is how a success is told
                            ' apart from Failure.
                            captions.Add(box.Text)
                            box.Close()
                        End If
                    Next
                End Sub
            form.Show()
            timer.Start()
            CType(form.Controls("Button1"), Button).PerformClick()
        End Using
        Return captions.ToArray()
    End Function

    Private Sub SetFolder(ByVal value As Object)
        Registry.SetValue("HKEY_CURRENT_USER\" & KeyPath, "AlbenorPublicPath", value)
    End Sub

    Private Function Status(ByVal code As String) As Object
        Return Scalar("SELECT Status FROM tblDiagnosis WHERE Icd = @p0", code)
    End Function

    Private Function Scalar(ByVal sql As String, ByVal ParamArray values As Object()) As Object
        ' Each call opens and closes its own connection, so no file handle outlives the query, and
        ' values bind in order as @p0, @p1 and so on.
        Using connection As New SqliteConnection("Data Source=" & database), command As New SqliteCommand(sql, connection)
            connection.Open()
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return command.ExecuteScalar()
        End Using
    End Function
End Class
