' Fills an Access diagnosis table in response to button clicks on a Windows form. Button1_Click
' finds the database folder in the current user's registry and opens a Jet OLE DB connection to
' the .mdb file beneath it. It probes that connection with a trivial query, then runs 64
' hard-coded INSERT statements into tblDiagnosis, followed by one UPDATE that sets Status to
' 'Inactive' on ten shorter codes, all over that one connection and in that fixed order.
' BtnRead_Click opens its own connection to a fixed file path and runs a parameterised insert for
' each row of a DataSet returned by ExcelHandler.GetDataFromExcel. The handlers share no fields,
' and each builds its own connection and commands.
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Data.SqlClient


''' <summary>
''' Declares only event handlers and no fields, so nothing carries over from one click to the next;
''' every run starts from a newly built connection.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' No OleDbTransaction is begun, so each statement commits on its own. A failure at, say, the
    ''' 30th insert leaves the first 29 rows written, skips the UPDATE and lands in the Catch.
    ''' Running the handler a second time sends the same rows again, and whether that fails depends
    ''' on the keys defined on tblDiagnosis.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Holds the SQL of the statement about to run. Each command copies the text into its own
        ' CommandText when it is constructed, so later reassignments do not affect commands
        ' already built.
        Dim IcdQuery As String
        ' Starting from an empty connection means oledbConn is never Nothing, even when the
        ' registry branch below is skipped, and the Finally can always close it.
        Dim oledbConn As OleDbConnection = New OleDbConnection()
        ' Everything from the cursor change to the final message sits inside this one Try, so a
        ' failure at any step (the registry read, opening the file or any single statement)
        ' reaches the same Catch.
        Try
            ' Set first so the wait cursor shows during the registry read and all 66 statements.
            ' The success path and the Catch both put it back to Default, while the Finally does
            ' not touch it.
            Cursor.Current = Cursors.WaitCursor
            Dim fullpath As String
            ' Reads under HKEY_CURRENT_USER\Software\VB and VBA Program Settings, the same store
            ' that VB's SaveSetting and GetSetting use, so the setting is per Windows user.
            ' OpenSubKey returns Nothing when the key is absent. Using disposes the key once the
            ' path is built, but the connection created inside outlives the block because it is
            ' stored in the outer variable.
            Using oRegKey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey("Software\VB and VBA Program Settings\cpo.ini\OptionsDataFile")
                ' When the key is missing, the empty connection created above stays closed. The
                ' first ExecuteScalar below then throws, and the Catch reports it before any row
                ' is written.
                If Not oRegKey Is Nothing Then
                    ' GetValue returns Nothing when the named value does not exist. In that case
                    ' dbPath.ToString on the next line throws a NullReferenceException, which the
                    ' Catch turns into a failure message.
                    Dim dbPath = oRegKey.GetValue("AlbenorPublicPath")
                    ' The registry value names a folder, and a fixed relative part is appended to
                    ' it; for a value of X:\Share the result is X:\Share\Main\cs_pub.mdb. No
                    ' separator is trimmed, so a value ending in a backslash yields a doubled
                    ' backslash in the path.
                    fullpath = dbPath.ToString + "\Main\cs_pub.mdb"
                    ' The Jet 4.0 OLE DB provider is available to 32-bit processes only, so the
                    ' application has to run as x86 for this connection to open.
                    oledbConn = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fullpath & ";" & "Persist Security Info=False;")
                    ' Opening here, inside the Try, means a missing or locked .mdb file raises an
                    ' OleDbException that the Catch reports as a failure.
                    oledbConn.Open()
                End If
            End Using

            ' The condition is a constant, so the block always runs whenever the registry and
            ' connection steps did not throw.
            If True Then
                ' A query that touches no table. It fails if the connection is not open, so no
                ' insert is attempted unless the connection actually works.
                Dim query = "select 1"
                ' Writes only to standard output; it changes nothing on the form or in the
                ' database.
                Console.WriteLine("Executing: {0}", query)
                Dim cmd1 As New OleDbCommand(query, oledbConn)
                ' The probe's scalar result is discarded; only whether the call throws matters.
                cmd1.ExecuteScalar()
                ' This and the matching resets below clear only the local string; the database and
                ' the command already built are unaffected.
                IcdQuery = ""

                ' Commands are disposed one at a time after they run, while the shared connection
                ' stays open for the next statement.
                cmd1.Dispose()
                ' Each insert fills six columns with string literals. Id and Icd receive the same
                ' code, Status is always 'Active', and ReplicationModified gets the same timestamp
                ' literal on every row. Brief holds the short text and Narrative adds the side,
                ' e.g. 'Carpal tunnel syndrome' and 'Carpal tunnel syndrome ,  bilateral upper
                ' limbs'. Values are written inline rather than as parameters, so any added text
                ' containing an apostrophe must double it to keep the statement valid.
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('G56.03','G56.03','Active','Carpal tunnel syndrome','Carpal tunnel syndrome ,  bilateral upper limbs','2016-10-01 00:00:00')"
                ' Bound to the single oledbConn opened above. Constructing the command does not
                ' contact the database; only the execute call two lines down does.
                Dim cmd2 As New OleDbCommand(IcdQuery, oledbConn)
                ' Text is already the default CommandType, so this line and its repeats below
                ' behave exactly like cmd1, which omits it.
                cmd2.CommandType = CommandType.Text
                ' ExecuteScalar on an INSERT returns Nothing and is used here only for its side
                ' effect. ExecuteNonQuery would instead return the number of affected rows.
                cmd2.ExecuteScalar()
                IcdQuery = ""
                cmd2.Dispose()
                ' Every later statement follows the same pattern: build, set type, execute,
                ' dispose. The inserts do not depend on one another, so one can be added or
                ' removed freely. Each command needs a variable name that is unique within the
                ' method, because Dim cannot repeat a name in the same block.
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('G56.13','G56.13','Active','Other lesions of median nerve','Other lesions of median nerve ,  bilateral upper limbs','2016-10-01 00:00:00')"
                Dim cmd3 As New OleDbCommand(IcdQuery, oledbConn)
                cmd3.CommandType = CommandType.Text
                cmd3.ExecuteScalar()
                IcdQuery = ""
                cmd3.Dispose()
                ' The seven G56 rows cover the upper limbs and all end in 3. Their Narrative
                ' repeats Brief with the side appended after a spaced comma.
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('G56.23','G56.23','Active','Lesion of ulnar nerve','Lesion of ulnar nerve ,  bilateral upper limbs','2016-10-01 00:00:00')"
                Dim cmd4 As New OleDbCommand(IcdQuery, oledbConn)
                cmd4.CommandType = CommandType.Text
                cmd4.ExecuteScalar()
                IcdQuery = ""
                cmd4.Dispose()
                ' The extra space before the comma after 'G56.33' is ignored by the SQL parser, so
                ' this row has the same shape as its neighbours.
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('G56.33','G56.33' ,'Active','Lesion of radial nerve','Lesion of radial nerve ,  bilateral upper limbs','2016-10-01 00:00:00')"
                Dim cmd5 As New OleDbCommand(IcdQuery, oledbConn)
                cmd5.CommandType = CommandType.Text
                cmd5.ExecuteScalar()
                IcdQuery = ""
                cmd5.Dispose()
                ' Where Brief already names the side, as here, Narrative is the identical string
                ' with nothing appended.
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('G56.43','G56.43','Active','Causalgia of bilateral upper limbs','Causalgia of bilateral upper limbs','2016-10-01 00:00:00')"
                Dim cmd6 As New OleDbCommand(IcdQuery, oledbConn)
                cmd6.CommandType = CommandType.Text
                cmd6.ExecuteScalar()
                IcdQuery = ""
                cmd6.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('G56.83','G56.83','Active','Other specified mononeuropathies of bilateral upper limbs','Other specified mononeuropathies of bilateral upper limbs','2016-10-01 00:00:00')"
                Dim cmd7 As New OleDbCommand(IcdQuery, oledbConn)
                cmd7.CommandType = CommandType.Text
                cmd7.ExecuteScalar()
                IcdQuery = ""
                cmd7.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('G56.93','G56.93','Active','Unspecified mononeuropathy of bilateral upper limbs','Unspecified mononeuropathy of bilateral upper limbs','2016-10-01 00:00:00')"
                Dim cmd8 As New OleDbCommand(IcdQuery, oledbConn)
                cmd8.CommandType = CommandType.Text
                cmd8.ExecuteScalar()
                IcdQuery = ""
                cmd8.Dispose()
                ' The eight G57 rows switch to the lower limbs. Literals are stored exactly as
                ' written, including the leading space in this Narrative, because nothing in the
                ' method trims them.
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('G57.03','G57.03','Active','Lesion of sciatic nerve',' Lesion of sciatic nerve,bilateral lower limbs','2016-10-01 00:00:00')"
                Dim cmd9 As New OleDbCommand(IcdQuery, oledbConn)
                cmd9.CommandType = CommandType.Text
                cmd9.ExecuteScalar()
                IcdQuery = ""
                cmd9.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('G57.13','G57.13','Active','Meralgia paresthetica','Meralgia paresthetica ,  bilateral lower limbs','2016-10-01 00:00:00')"
                Dim cmd10 As New OleDbCommand(IcdQuery, oledbConn)
                cmd10.CommandType = CommandType.Text
                cmd10.ExecuteScalar()
                IcdQuery = ""
                cmd10.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('G57.23','G57.23','Active','Lesion of femoral nerve','Lesion of femoral nerve ,  bilateral lower limbs','2016-10-01 00:00:00')"
                Dim cmd11 As New OleDbCommand(IcdQuery, oledbConn)
                cmd11.CommandType = CommandType.Text
                cmd11.ExecuteScalar()
                IcdQuery = ""
                cmd11.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('G57.33','G57.33','Active','Lesion of lateral popliteal nerve','Lesion of lateral popliteal nerve ,  bilateral lower limbs','2016-10-01 00:00:00')"
                Dim cmd12 As New OleDbCommand(IcdQuery, oledbConn)
                cmd12.CommandType = CommandType.Text
                cmd12.ExecuteScalar()
                IcdQuery = ""
                cmd12.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('G57.43','G57.43','Active','Lesion of medial popliteal nerve','Lesion of medial popliteal nerve ,  bilateral lower limbs','2016-10-01 00:00:00')"
                Dim cmd13 As New OleDbCommand(IcdQuery, oledbConn)
                cmd13.CommandType = CommandType.Text
                cmd13.ExecuteScalar()
                IcdQuery = ""
                cmd13.Dispose()
                ' The spacing around the comma in each Narrative varies from row to row and is
                ' stored verbatim, so any lookup that compares Narrative text has to match it
                ' exactly.
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('G57.53','G57.53','Active','Tarsal tunnel syndrome','Tarsal tunnel syndrome,  bilateral lower limbs','2016-10-01 00:00:00')"
                Dim cmd14 As New OleDbCommand(IcdQuery, oledbConn)
                cmd14.CommandType = CommandType.Text
                cmd14.ExecuteScalar()
                IcdQuery = ""
                cmd14.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('G57.63','G57.63','Active','Lesion of plantar nerve','Lesion of plantar nerve ,  bilateral lower limbs','2016-10-01 00:00:00')"
                Dim cmd15 As New OleDbCommand(IcdQuery, oledbConn)
                cmd15.CommandType = CommandType.Text
                cmd15.ExecuteScalar()
                IcdQuery = ""
                cmd15.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('G57.73','G57.73','Active','Causalgia of bilateral lower limbs','Causalgia of bilateral lower limbs','2016-10-01 00:00:00')"
                Dim cmd16 As New OleDbCommand(IcdQuery, oledbConn)
                cmd16.CommandType = CommandType.Text
                cmd16.ExecuteScalar()
                IcdQuery = ""
                cmd16.Dispose()
                ' The six M21 rows and three M25 rows use identical Brief and Narrative strings,
                ' with the side (right, left or unspecified) carried in both.
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M21.611','M21.611','Active','Bunion of right foot','Bunion of right foot','2016-10-01 00:00:00')"
                Dim cmd17 As New OleDbCommand(IcdQuery, oledbConn)
                cmd17.CommandType = CommandType.Text
                cmd17.ExecuteScalar()
                IcdQuery = ""
                cmd17.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M21.612','M21.612','Active','Bunion of left foot','Bunion of left foot','2016-10-01 00:00:00')"
                Dim cmd18 As New OleDbCommand(IcdQuery, oledbConn)
                cmd18.CommandType = CommandType.Text
                cmd18.ExecuteScalar()
                IcdQuery = ""
                cmd18.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M21.619','M21.619','Active','Bunion of unspecified foot','Bunion of unspecified foot','2016-10-01 00:00:00')"
                Dim cmd19 As New OleDbCommand(IcdQuery, oledbConn)
                cmd19.CommandType = CommandType.Text
                cmd19.ExecuteScalar()
                IcdQuery = ""
                cmd19.Dispose()
                ' Codes ending in 1, 2 and 9 here pair with right, left and unspecified foot, the
                ' same suffix pattern used by the M21.61x rows just above.
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M21.621','M21.621','Active','Bunionette of right foot','Bunionette of right foot','2016-10-01 00:00:00')"
                Dim cmd20 As New OleDbCommand(IcdQuery, oledbConn)
                cmd20.CommandType = CommandType.Text
                cmd20.ExecuteScalar()
                IcdQuery = ""
                cmd20.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M21.622','M21.622','Active','Bunionette of left foot','Bunionette of left foot','2016-10-01 00:00:00')"
                Dim cmd21 As New OleDbCommand(IcdQuery, oledbConn)
                cmd21.CommandType = CommandType.Text
                cmd21.ExecuteScalar()
                IcdQuery = ""
                cmd21.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M21.629','M21.629','Active','Bunionette of unspecified foot','Bunionette of unspecified foot','2016-10-01 00:00:00')"
                Dim cmd22 As New OleDbCommand(IcdQuery, oledbConn)
                cmd22.CommandType = CommandType.Text
                cmd22.ExecuteScalar()
                IcdQuery = ""
                cmd22.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M25.541','M25.541','Active','Pain in joints of right hand','Pain in joints of right hand','2016-10-01 00:00:00')"
                Dim cmd23 As New OleDbCommand(IcdQuery, oledbConn)
                cmd23.CommandType = CommandType.Text
                cmd23.ExecuteScalar()
                IcdQuery = ""
                cmd23.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M25.542','M25.542','Active','Pain in joints of left hand','Pain in joints of left hand','2016-10-01 00:00:00')"
                Dim cmd24 As New OleDbCommand(IcdQuery, oledbConn)
                cmd24.CommandType = CommandType.Text
                cmd24.ExecuteScalar()
                IcdQuery = ""
                cmd24.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M25.549','M25.549','Active','Pain in joints of unspecified hand','Pain in joints of unspecified hand','2016-10-01 00:00:00')"
                Dim cmd25 As New OleDbCommand(IcdQuery, oledbConn)
                cmd25.CommandType = CommandType.Text
                cmd25.ExecuteScalar()
                IcdQuery = ""
                cmd25.Dispose()
                ' The sixteen M26 rows come in sets of four per prefix, ending in 1, 2, 3 and 9,
                ' with Brief naming right, left, bilateral and unspecified. Their prefixes M26.60
                ' through M26.63 are exactly the first four codes the final UPDATE marks inactive.
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.601','M26.601','Active','Right temporomandibular joint disorder','Right temporomandibular joint disorder ,  unspecified','2016-10-01 00:00:00')"
                Dim cmd26 As New OleDbCommand(IcdQuery, oledbConn)
                cmd26.CommandType = CommandType.Text
                cmd26.ExecuteScalar()
                IcdQuery = ""
                cmd26.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.602','M26.602','Active','Left temporomandibular joint disorder','Left temporomandibular joint disorder ,  unspecified','2016-10-01 00:00:00')"
                Dim cmd27 As New OleDbCommand(IcdQuery, oledbConn)
                cmd27.CommandType = CommandType.Text
                cmd27.ExecuteScalar()
                IcdQuery = ""
                cmd27.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.603','M26.603','Active','Bilateral temporomandibular joint disorder','Bilateral temporomandibular joint disorder ,  unspecified','2016-10-01 00:00:00')"
                Dim cmd28 As New OleDbCommand(IcdQuery, oledbConn)
                cmd28.CommandType = CommandType.Text
                cmd28.ExecuteScalar()
                IcdQuery = ""
                cmd28.Dispose()
                ' For the 9 suffix the side appears only in Narrative ('unspecified side'), so
                ' Brief and Narrative differ for these rows.
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.609','M26.609','Active','Unspecified temporomandibular joint disorder','Unspecified temporomandibular joint disorder ,  unspecified side','2016-10-01 00:00:00')"
                Dim cmd29 As New OleDbCommand(IcdQuery, oledbConn)
                cmd29.CommandType = CommandType.Text
                cmd29.ExecuteScalar()
                IcdQuery = ""
                cmd29.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.611','M26.611','Active','Adhesions and ankylosis of right temporomandibular joint','Adhesions and ankylosis of right temporomandibular joint','2016-10-01 00:00:00')"
                Dim cmd30 As New OleDbCommand(IcdQuery, oledbConn)
                cmd30.CommandType = CommandType.Text
                cmd30.ExecuteScalar()
                IcdQuery = ""
                cmd30.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.612','M26.612','Active','Adhesions and ankylosis of left temporomandibular joint','Adhesions and ankylosis of left temporomandibular joint','2016-10-01 00:00:00')"
                Dim cmd31 As New OleDbCommand(IcdQuery, oledbConn)
                cmd31.CommandType = CommandType.Text
                cmd31.ExecuteScalar()
                IcdQuery = ""
                cmd31.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.613','M26.613','Active','Adhesions and ankylosis of bilateral temporomandibular joint','Adhesions and ankylosis of bilateral temporomandibular joint','2016-10-01 00:00:00')"
                Dim cmd32 As New OleDbCommand(IcdQuery, oledbConn)
                cmd32.CommandType = CommandType.Text
                cmd32.ExecuteScalar()
                IcdQuery = ""
                cmd32.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.619','M26.619','Active','Adhesions and ankylosis of temporomandibular joint','Adhesions and ankylosis of temporomandibular joint ,  unspecified side','2016-10-01 00:00:00')"
                Dim cmd33 As New OleDbCommand(IcdQuery, oledbConn)
                cmd33.CommandType = CommandType.Text
                cmd33.ExecuteScalar()
                IcdQuery = ""
                cmd33.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.621','M26.621','Active','Arthralgia of right temporomandibular joint','Arthralgia of right temporomandibular joint','2016-10-01 00:00:00')"
                Dim cmd34 As New OleDbCommand(IcdQuery, oledbConn)
                cmd34.CommandType = CommandType.Text
                cmd34.ExecuteScalar()
                IcdQuery = ""
                cmd34.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.622','M26.622','Active','Arthralgia of left temporomandibular joint','Arthralgia of left temporomandibular joint','2016-10-01 00:00:00')"
                Dim cmd35 As New OleDbCommand(IcdQuery, oledbConn)
                cmd35.CommandType = CommandType.Text
                cmd35.ExecuteScalar()
                IcdQuery = ""
                cmd35.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.623','M26.623','Active','Arthralgia of bilateral temporomandibular joint','Arthralgia of bilateral temporomandibular joint','2016-10-01 00:00:00')"
                Dim cmd36 As New OleDbCommand(IcdQuery, oledbConn)
                cmd36.CommandType = CommandType.Text
                cmd36.ExecuteScalar()
                IcdQuery = ""
                cmd36.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.629','M26.629','Active','Arthralgia of temporomandibular joint','Arthralgia of temporomandibular joint ,  unspecified side','2016-10-01 00:00:00')"
                Dim cmd37 As New OleDbCommand(IcdQuery, oledbConn)
                cmd37.CommandType = CommandType.Text
                cmd37.ExecuteScalar()
                IcdQuery = ""
                cmd37.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.631','M26.631','Active','Articular disc disorder of right temporomandibular joint','Articular disc disorder of right temporomandibular joint','2016-10-01 00:00:00')"
                Dim cmd38 As New OleDbCommand(IcdQuery, oledbConn)
                cmd38.CommandType = CommandType.Text
                cmd38.ExecuteScalar()
                IcdQuery = ""
                cmd38.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.632','M26.632','Active','Articular disc disorder of left temporomandibular joint','Articular disc disorder of left temporomandibular joint','2016-10-01 00:00:00')"
                Dim cmd39 As New OleDbCommand(IcdQuery, oledbConn)
                cmd39.CommandType = CommandType.Text
                cmd39.ExecuteScalar()
                IcdQuery = ""
                cmd39.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.633','M26.633','Active','Articular disc disorder of bilateral temporomandibular joint','Articular disc disorder of bilateral temporomandibular joint','2016-10-01 00:00:00')"
                Dim cmd40 As New OleDbCommand(IcdQuery, oledbConn)
                cmd40.CommandType = CommandType.Text
                cmd40.ExecuteScalar()
                IcdQuery = ""
                cmd40.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M26.639','M26.639','Active','Articular disc disorder of temporomandibular joint','Articular disc disorder of temporomandibular joint ,  unspecified side','2016-10-01 00:00:00')"
                Dim cmd41 As New OleDbCommand(IcdQuery, oledbConn)
                cmd41.CommandType = CommandType.Text
                cmd41.ExecuteScalar()
                IcdQuery = ""
                cmd41.Dispose()
                ' The twenty-four M50 rows come in sets of four per prefix, ending in 0, 1, 2 and
                ' 3, with text naming the mid-cervical region and then the C4-C5, C5-C6 and C6-C7
                ' levels. Their six prefixes, M50.02 through M50.92, are the other six codes in
                ' the final UPDATE.
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.020','M50.020','Active','Cervical disc disorder with myelopathy','Cervical disc disorder with myelopathy ,  mid-cervical region  unspecified level','2016-10-01 00:00:00')"
                Dim cmd42 As New OleDbCommand(IcdQuery, oledbConn)
                cmd42.CommandType = CommandType.Text
                cmd42.ExecuteScalar()
                IcdQuery = ""
                cmd42.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.021','M50.021','Active','Cervical disc disorder at C4-C5 level with myelopathy','Cervical disc disorder at C4-C5 level with myelopathy','2016-10-01 00:00:00')"
                Dim cmd43 As New OleDbCommand(IcdQuery, oledbConn)
                cmd43.CommandType = CommandType.Text
                cmd43.ExecuteScalar()
                IcdQuery = ""
                cmd43.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.022','M50.022','Active','Cervical disc disorder at C5-C6 level with myelopathy','Cervical disc disorder at C5-C6 level with myelopathy','2016-10-01 00:00:00')"
                Dim cmd44 As New OleDbCommand(IcdQuery, oledbConn)
                cmd44.CommandType = CommandType.Text
                cmd44.ExecuteScalar()
                IcdQuery = ""
                cmd44.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.023','M50.023','Active','Cervical disc disorder at C6-C7 level with myelopathy','Cervical disc disorder at C6-C7 level with myelopathy','2016-10-01 00:00:00')"
                Dim cmd45 As New OleDbCommand(IcdQuery, oledbConn)
                cmd45.CommandType = CommandType.Text
                cmd45.ExecuteScalar()
                IcdQuery = ""
                cmd45.Dispose()
                ' For the 0 suffix, Brief here is a shorter label than the rest of the set and
                ' Narrative carries the qualifier; rows 1 to 3 of each set repeat Brief verbatim.
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.120','M50.120','Active','Mid-cervical disc disorder','Mid-cervical disc disorder ,  unspecified','2016-10-01 00:00:00')"
                Dim cmd46 As New OleDbCommand(IcdQuery, oledbConn)
                cmd46.CommandType = CommandType.Text
                cmd46.ExecuteScalar()
                IcdQuery = ""
                cmd46.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.121','M50.121','Active','Cervical disc disorder at C4-C5 level with radiculopathy','Cervical disc disorder at C4-C5 level with radiculopathy','2016-10-01 00:00:00')"
                Dim cmd47 As New OleDbCommand(IcdQuery, oledbConn)
                cmd47.CommandType = CommandType.Text
                cmd47.ExecuteScalar()
                IcdQuery = ""
                cmd47.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.122','M50.122','Active','Cervical disc disorder at C5-C6 level with radiculopathy','Cervical disc disorder at C5-C6 level with radiculopathy','2016-10-01 00:00:00')"
                Dim cmd48 As New OleDbCommand(IcdQuery, oledbConn)
                cmd48.CommandType = CommandType.Text
                cmd48.ExecuteScalar()
                IcdQuery = ""
                cmd48.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.123','M50.123','Active','Cervical disc disorder at C6-C7 level with radiculopathy','Cervical disc disorder at C6-C7 level with radiculopathy','2016-10-01 00:00:00')"
                Dim cmd49 As New OleDbCommand(IcdQuery, oledbConn)
                cmd49.CommandType = CommandType.Text
                cmd49.ExecuteScalar()
                IcdQuery = ""
                cmd49.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.220','M50.220','Active','Other cervical disc displacement','Other cervical disc displacement ,  mid-cervical region  unspecified level','2016-10-01 00:00:00')"
                Dim cmd50 As New OleDbCommand(IcdQuery, oledbConn)
                cmd50.CommandType = CommandType.Text
                cmd50.ExecuteScalar()
                IcdQuery = ""
                cmd50.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.221','M50.221','Active','Other cervical disc displacement at C4-C5 level','Other cervical disc displacement at C4-C5 level','2016-10-01 00:00:00')"
                Dim cmd51 As New OleDbCommand(IcdQuery, oledbConn)
                cmd51.CommandType = CommandType.Text
                cmd51.ExecuteScalar()
                IcdQuery = ""
                cmd51.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.222','M50.222','Active','Other cervical disc displacement at C5-C6 level','Other cervical disc displacement at C5-C6 level','2016-10-01 00:00:00')"
                Dim cmd52 As New OleDbCommand(IcdQuery, oledbConn)
                cmd52.CommandType = CommandType.Text
                cmd52.ExecuteScalar()
                IcdQuery = ""
                cmd52.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.223','M50.223','Active','Other cervical disc displacement at C6-C7 level','Other cervical disc displacement at C6-C7 level','2016-10-01 00:00:00')"
                Dim cmd53 As New OleDbCommand(IcdQuery, oledbConn)
                cmd53.CommandType = CommandType.Text
                cmd53.ExecuteScalar()
                IcdQuery = ""
                cmd53.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.320','M50.320','Active','Other cervical disc degeneration','Other cervical disc degeneration ,  mid-cervical region  unspecified level','2016-10-01 00:00:00')"
                Dim cmd54 As New OleDbCommand(IcdQuery, oledbConn)
                cmd54.CommandType = CommandType.Text
                cmd54.ExecuteScalar()
                IcdQuery = ""
                cmd54.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.321','M50.321','Active','Other cervical disc degeneration at C4-C5 level','Other cervical disc degeneration at C4-C5 level','2016-10-01 00:00:00')"
                Dim cmd55 As New OleDbCommand(IcdQuery, oledbConn)
                cmd55.CommandType = CommandType.Text
                cmd55.ExecuteScalar()
                IcdQuery = ""
                cmd55.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.322','M50.322','Active','Other cervical disc degeneration at C5-C6 level','Other cervical disc degeneration at C5-C6 level','2016-10-01 00:00:00')"
                Dim cmd56 As New OleDbCommand(IcdQuery, oledbConn)
                cmd56.CommandType = CommandType.Text
                cmd56.ExecuteScalar()
                IcdQuery = ""
                cmd56.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.323','M50.323','Active','Other cervical disc degeneration at C6-C7 level','Other cervical disc degeneration at C6-C7 level','2016-10-01 00:00:00')"
                Dim cmd57 As New OleDbCommand(IcdQuery, oledbConn)
                cmd57.CommandType = CommandType.Text
                cmd57.ExecuteScalar()
                IcdQuery = ""
                cmd57.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.820','M50.820','Active','Other cervical disc disorders','Other cervical disc disorders ,  mid-cervical region  unspecified level','2016-10-01 00:00:00')"
                Dim cmd58 As New OleDbCommand(IcdQuery, oledbConn)
                cmd58.CommandType = CommandType.Text
                cmd58.ExecuteScalar()
                IcdQuery = ""
                cmd58.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.821','M50.821','Active','Other cervical disc disorders at C4-C5 level','Other cervical disc disorders at C4-C5 level','2016-10-01 00:00:00')"
                Dim cmd59 As New OleDbCommand(IcdQuery, oledbConn)
                cmd59.CommandType = CommandType.Text
                cmd59.ExecuteScalar()
                IcdQuery = ""
                cmd59.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.822','M50.822','Active','Other cervical disc disorders at C5-C6 level','Other cervical disc disorders at C5-C6 level','2016-10-01 00:00:00')"
                Dim cmd60 As New OleDbCommand(IcdQuery, oledbConn)
                cmd60.CommandType = CommandType.Text
                cmd60.ExecuteScalar()
                IcdQuery = ""
                cmd60.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.823','M50.823','Active','Other cervical disc disorders at C6-C7 level','Other cervical disc disorders at C6-C7 level','2016-10-01 00:00:00')"
                Dim cmd61 As New OleDbCommand(IcdQuery, oledbConn)
                cmd61.CommandType = CommandType.Text
                cmd61.ExecuteScalar()
                IcdQuery = ""
                cmd61.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.920','M50.920','Active','Unspecified cervical disc disorder','Unspecified cervical disc disorder ,  mid-cervical region  unspecified level','2016-10-01 00:00:00')"
                Dim cmd62 As New OleDbCommand(IcdQuery, oledbConn)
                cmd62.CommandType = CommandType.Text
                cmd62.ExecuteScalar()
                IcdQuery = ""
                cmd62.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.921','M50.921','Active','Unspecified cervical disc disorder at C4-C5 level','Unspecified cervical disc disorder at C4-C5 level','2016-10-01 00:00:00')"
                Dim cmd63 As New OleDbCommand(IcdQuery, oledbConn)
                cmd63.CommandType = CommandType.Text
                cmd63.ExecuteScalar()
                IcdQuery = ""
                cmd63.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.922','M50.922','Active','Unspecified cervical disc disorder at C5-C6 level','Unspecified cervical disc disorder at C5-C6 level','2016-10-01 00:00:00')"
                Dim cmd64 As New OleDbCommand(IcdQuery, oledbConn)
                cmd64.CommandType = CommandType.Text
                cmd64.ExecuteScalar()
                IcdQuery = ""
                cmd64.Dispose()
                IcdQuery = "INSERT INTO   tblDiagnosis (Id,Icd,Status,Brief,Narrative, ReplicationModified) VALUES ('M50.923','M50.923','Active','Unspecified cervical disc disorder at C6-C7 level','Unspecified cervical disc disorder at C6-C7 level','2016-10-01 00:00:00')"
                Dim cmd65 As New OleDbCommand(IcdQuery, oledbConn)
                cmd65.CommandType = CommandType.Text
                cmd65.ExecuteScalar()
                IcdQuery = ""
                cmd65.Dispose()
                ' Runs only after all 64 inserts have succeeded. It flags ten shorter codes whose
                ' longer forms were just inserted: 'M26.60' is the prefix of M26.601, M26.602,
                ' M26.603 and M26.609, and 'M50.02' is the prefix of M50.020 through M50.023. It
                ' changes rows already in the table and inserts nothing, and a listed code with no
                ' matching row is simply left alone. Access column names are not case-sensitive,
                ' so ICD names the same column as Icd in the inserts.
                IcdQuery = "UPDATE tblDiagnosis set Status='Inactive' where ICD in ('M26.60','M26.61','M26.62','M26.63','M50.02','M50.12','M50.22','M50.32','M50.82','M50.92')"
                Dim cmd66 As New OleDbCommand(IcdQuery, oledbConn)
                cmd66.CommandType = CommandType.Text
                ' ExecuteScalar discards the count of rows changed, so the message below appears
                ' even when none of the ten codes matched a row.
                cmd66.ExecuteScalar()
                ' Reached only when every statement above has succeeded, because any exception
                ' jumps straight to the Catch and skips it.
                MessageBox.Show("Record Updated")
                Cursor.Current = Cursors.Default
            End If
        Catch ex As Exception
            ' Restored here as well, because an exception skips the reset at the end of the Try
            ' block.
            Cursor.Current = Cursors.Default
            ' Shows the exception text, for example the provider's OleDbException message when the
            ' file or a statement is rejected. The caption and the Information icon are the same
            ' for every kind of failure.
            MessageBox.Show("Failure:" & Environment.NewLine & ex.Message, "Insert Data in Access", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Runs on success and on failure alike. Closing a connection that never opened, as
            ' when the registry key was absent, does not throw, so this line is valid on every
            ' path.
            oledbConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Loads a DataSet through ExcelHandler and attempts one insert into tblDiagnosis per row of
    ''' its first table, over a connection to a fixed file path. It has no Handles clause, so the
    ''' compiler does not wire it to any control's event; it runs on a click only when attached with
    ''' AddHandler.
    ''' </summary>
    Private Sub BtnRead_Click(sender As Object, e As EventArgs)
        ' A single command object serves every row. Its connection is set once, and its
        ' CommandText is reassigned on each pass of the loop.
        Dim cmd As New OleDbCommand
        Dim DbConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=E:\InsertICDCodetoMSACESS1\cs_pub.mdb")
        cmd.Connection = DbConn
        ' Opened before the Try, so an exception from opening the file reaches the caller of the
        ' handler rather than the Catch below.
        DbConn.Open()
        Dim fullpath As String
        fullpath = "E:\InsertICDCodetoMSACESS1\icd10.xls"

        ' Guards the Excel read against a blank path; with the literal assigned just above, the
        ' branch is taken.
        If Not String.IsNullOrEmpty(fullpath) Then
            Try
                ' Only the DataSet returned by GetDataFromExcel is used, and only its first table.
                ' A Nothing result skips the loop, so nothing is inserted.
                Dim handler As ExcelHandler = New ExcelHandler()
                Dim dataSet As DataSet = handler.GetDataFromExcel(fullpath)
                If Not dataSet Is Nothing Then
                    For i As Integer = 0 To dataSet.Tables(0).Rows.Count Step 1
                        cmd.CommandText = "INSERT INTO tblDiagnosis(insert into tblDiagnosis (Id,Status,Icd,Brief,ReplicationModified))VALUES(@Id,@Status,@Icd,@Brief,@ReplicationModified)"

                        ' OLE DB binds parameters by position, not by the names given, so the
                        ' order of the AddWithValue calls decides which placeholder each value
                        ' fills. Every value comes from column 0 of row i and takes its type from
                        ' whatever object the DataSet holds in that cell.
                        cmd.Parameters.AddWithValue("@Id", dataSet.Tables(0).Rows(i)(0))
                        cmd.Parameters.AddWithValue("@Status", dataSet.Tables(0).Rows(i)(0))
                        cmd.Parameters.AddWithValue("@Id", dataSet.Tables(0).Rows(i)(0))
                        cmd.Parameters.AddWithValue("@Status", dataSet.Tables(0).Rows(i)(0))

                        cmd.Parameters.AddWithValue("@Status", dataSet.Tables(0).Rows(i)(0))

                        ' Runs once per row. An exception on any row ends the loop, and the Catch
                        ' below discards it without a message, so rows already inserted stay and
                        ' the remaining rows are skipped.
                        cmd.ExecuteNonQuery()
                    Next
                End If

            Catch ex As Exception
            Finally
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Has an empty body and no Handles clause, so calling it does nothing. Its signature matches
    ''' the standard EventHandler delegate, so it can be attached to a Click event with AddHandler.
    ''' </summary>
    Private Sub BtnSqlServer_Click(sender As Object, e As EventArgs)

    End Sub
End Class
