' Records each controller initialisation as a line in a per-device CSV file in the application
' folder. When ENABLE_LOG_SQL is set, it also sends the record to the database through the
' AddController stored procedure on a separate thread. writeInitLog formats the record, creates
' the file with a header on first use and skips a line identical to the last one. It then copies
' the fields into the shared info structure handed to WriteLogToDB. Option Compare Text makes the
' String = and <> comparisons here case-insensitive.
Option Compare Text
Imports System.Threading
Imports System.Data.SqlClient

Module modLog
    Friend ENABLE_LOG_SQL As Boolean = False ' copy init records to the SQL database too
    ''' <summary>
    ''' Cleared at the end of writeInitLog when it completes without an exception; nothing in this
    ''' module sets it to True.
    ''' </summary>
    Friend WRITE_INIT_LOG_NEEDED As Boolean = False
    Dim trd As Thread
    ''' <summary>
    ''' Holds one log record with every field already formatted as text; WriteLogToDB sends each
    ''' field as a string parameter.
    ''' </summary>
    Structure logInfo
        Dim type As String
        Dim oldNND As String
        Dim newNND As String
        Dim serialStr As String
        Dim MNstr As String
        Dim bootVer As String
        Dim appVer As String
        Dim date01 As String
        Dim date02 As String
        Dim timestamp As String
        Dim login As String
        Dim err As String
        Dim action As String
    End Structure
    ''' <summary>
    ''' Shared between calls and refilled on each SQL write. It is boxed when passed to the thread,
    ''' so the thread works on its own copy.
    ''' </summary>
    Dim info As New logInfo
    Public Sub writeInitLog(_can As Byte, MNstr As String, serialNumber As String, _
                            type As String, bootVer As String, appVer As String, _
                            date01str As String, date02str As String, currNND As Byte, _
                            newNND As Byte, err As String, login As String, _
                            strAction As String)
        Dim csv, fName As String
        ' Only when the new node value is 0xDC does "@T" in the type string become "@D".
        ' String.Replace is used, so this match is case-sensitive.
        If newNND = &HDC Then
            type = type.Replace("@T", "@D") 'cut of "blck" mode after writing nnd@
        End If
        Dim tempStr As String
        Dim crisName = find_CRIS(currNND)
        ' The file name uses find_CRIS's result for the current node as upper-case hex, so records
        ' are split into one file per value it returns.
        fName = Application.StartupPath + "\log_" & Convert.ToString(crisName, 16).ToUpper & ".csv"
        ' The header is written only when the file is missing, so its column order must match the
        ' csv lines built below.
        If System.IO.File.Exists(fName) = False Then
            tempStr = "Type" & "," & _
                                   "NND old" & "," & _
                                   "NND new" & "," & _
                                   "Serial number" & "," & _
                                   "M/N" & "," & _
                                   "BOOT version" & "," & _
                                   "App version" & "," & _
                                   "Date #1" & "," & _
                                   "Date #2" & "," & _
                                   "Change date" & "," & _
                                   "Login" & "," & _
                                   "Errors" & "," & _
                                   "Action"
            Using sw As New System.IO.StreamWriter(fName)
                sw.WriteLine(tempStr)
            End Using
        End If

        ' A model number shorter than 19 characters is replaced by the zero placeholder. Hyphens
        ' are stripped later either way, so "12-34" is logged as "0000000000000000".
        If MNstr.Length < 19 Then
            MNstr = "0000-0000-0000-0000"
        End If
        Try
            ' Under Option Compare Text this also matches "first init". A first initialisation
            ' logs "--" as the old node. Node numbers are unpadded upper-case hex: 10 becomes "A"
            ' and 220 becomes "DC".
            If strAction = "First INIT" Then
                csv = type & "," & "--" & "," & _
                                                Convert.ToString(newNND, 16).ToUpper & "," & _
                                                serialNumber & "," & _
                                                MNstr.Replace("-", "") & "," & _
                                                bootVer & "," & _
                                                appVer & "," & _
                                                date01str & "," & _
                                                date02str & "," & _
                                                Date.Now.ToShortDateString & " " & Date.Now.ToLongTimeString & "," & _
                                                login & "," & _
                                                err & "," & _
                                                strAction
            Else
                csv = type & "," & Convert.ToString(currNND, 16).ToUpper() & "," & _
                                                Convert.ToString(newNND, 16).ToUpper & "," & _
                                                serialNumber & "," & _
                                                MNstr.Replace("-", "") & "," & _
                                                bootVer & "," & _
                                                appVer & "," & _
                                                date01str & "," & _
                                                date02str & "," & _
                                                Date.Now.ToShortDateString & " " & Date.Now.ToLongTimeString & "," & _
                                                login & "," & _
                                                err & "," & _
                                                strAction
            End If
            ' The whole file is read to compare the new line with the last one, so consecutive
            ' identical calls add only one line but still clear the flag. On an existing but empty
            ' file the index is -1, the lookup throws, and the Catch returns with the flag still
            ' set.
            Dim lines As String() = System.IO.File.ReadAllLines(fName)
            If lines(lines.Length - 1) <> csv Then
                ' Opened in append mode; the SQL copy is started only when a line was actually
                ' appended.
                Using sw As New System.IO.StreamWriter(fName, True)
                    sw.WriteLine(csv)
                    If ENABLE_LOG_SQL Then
                        info.type = type
                        If strAction = "First INIT" Then
                            info.oldNND = "--"
                        Else
                            info.oldNND = Convert.ToString(currNND, 16).ToUpper
                        End If
                        info.newNND = Convert.ToString(newNND, 16).ToUpper
                        info.serialStr = serialNumber
                        info.MNstr = MNstr.Replace("-", "")
                        info.bootVer = bootVer
                        info.appVer = appVer
                        info.date01 = date01str
                        info.date02 = date02str
                        info.timestamp = Date.Now.ToShortDateString & " " & Date.Now.ToLongTimeString
                        info.err = err
                        info.login = login
                        info.action = strAction
                        ' A new thread per record keeps the database call off the caller's thread.
                        ' The caller neither waits for it nor sees its errors.
                        trd = New Thread(AddressOf WriteLogToDB)
                        trd.Start(info)
                    End If
                End Using
            End If
        Catch ex As Exception
            Return
        End Try
        ' The flag is cleared only when the steps above finished without an exception; otherwise
        ' it stays set.
        WRITE_INIT_LOG_NEEDED = False
    End Sub

    ''' <summary>
    ''' Runs on the thread started by writeInitLog and calls AddController with the thirteen record
    ''' fields as parameters, sending each Nothing as an empty string. Any returned rows are read
    ''' from column 0 into a local string. On failure, the command text and every parameter with its
    ''' value are appended to SQLCommandsLog.log in the application folder.
    ''' </summary>
    Public Sub WriteLogToDB(inf As logInfo)
        Dim logName = Application.StartupPath + "\SQLCommandsLog.log"
        Dim myConn As System.Data.SqlClient.SqlConnection = Nothing
        Dim myCmd As System.Data.SqlClient.SqlCommand = Nothing
        Dim myReader As SqlDataReader = Nothing
        Dim results As String = ""
        Dim connectionstring As String = SQL_CONNECTION
        Try
            myConn = New SqlConnection(connectionstring)
            myCmd = myConn.CreateCommand()
            myCmd.CommandText = "EXEC [dbo].[AddController]" & _
                 " @mNumber = @mNumber," & _
                 " @sNumber = @sNumber," & _
                 " @idString = @idString," & _
                 " @nnd1 = @nnd1," & _
                 " @nnd2 = @nnd2," & _
                 " @login = @login," & _
                 " @bootVersion = @bootVersion," & _
                 " @appVersion = @appVersion," & _
                 " @date1 = @date1," & _
                 " @date2 = @date2," & _
                 " @timestamp = @timestamp," & _
                 " @error = @error," & _
                 " @action = @action"
            myCmd.Parameters.AddWithValue("@mNumber", If(inf.MNstr, ""))
            myCmd.Parameters.AddWithValue("@sNumber", If(inf.serialStr, ""))
            myCmd.Parameters.AddWithValue("@idString", If(inf.type, ""))
            myCmd.Parameters.AddWithValue("@nnd1", If(inf.oldNND, ""))
            myCmd.Parameters.AddWithValue("@nnd2", If(inf.newNND, ""))
            myCmd.Parameters.AddWithValue("@login", If(inf.login, ""))
            myCmd.Parameters.AddWithValue("@bootVersion", If(inf.bootVer, ""))
            myCmd.Parameters.AddWithValue("@appVersion", If(inf.appVer, ""))
            myCmd.Parameters.AddWithValue("@date1", If(inf.date01, ""))
            myCmd.Parameters.AddWithValue("@date2", If(inf.date02, ""))
            myCmd.Parameters.AddWithValue("@timestamp", If(inf.timestamp, ""))
            myCmd.Parameters.AddWithValue("@error", If(inf.err, ""))
            myCmd.Parameters.AddWithValue("@action", If(inf.action, ""))
            myConn.Open()
            ' ExecuteReader is used so that rows returned by the procedure can be read; their
            ' first column must be a string for GetString.
            myReader = myCmd.ExecuteReader()
            While myReader.Read
                results &= myReader.GetString(0) & vbTab & vbLf
            End While
            myReader.Close()
            myConn.Close()
        Catch ex As Exception
            ' Append mode, so the entries from every failed call build up in one file.
            Using sw As New System.IO.StreamWriter(logName, True)
                sw.WriteLine(myCmd.CommandText)
                For Each prm As SqlParameter In myCmd.Parameters
                    sw.WriteLine(prm.ParameterName & " = '" & CStr(prm.Value) & "'")
                Next
            End Using
        Finally
            ' Closing the reader again after a successful run does no harm, and Dispose also
            ' closes the connection.
            If myReader IsNot Nothing Then myReader.Close()
            If myConn IsNot Nothing Then myConn.Dispose()
        End Try
    End Sub

End Module
