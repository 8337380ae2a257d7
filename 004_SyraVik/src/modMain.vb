Imports System.IO

''' <summary>
''' The program's start (MyType WindowsFormsWithCustomSubMain). Before frmMain is created it loads
''' the settings and databases the forms read, creates the tray form and starts the APP socket
''' service (TCP PORT_NUM_APP); when frmMain has closed it stops the service and removes the tray icon.
''' </summary>
Module modMain

    ''' <summary>Base address of the update server; the Registry key "Update_Host" overrides it.</summary>
    Friend UPDATE_HOST As String = "http://updates.example:8090"
    ''' <summary>Connection string of the controllers' log database (AddController, GetHistory): the Registry key "SQL_Connection".</summary>
    Friend SQL_CONNECTION As String = ""

    <STAThread()>
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Try
            LoadData(Application.StartupPath)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "SyraVik")
            Return
        End Try
        ' Balloon messages from the socket threads are posted to the tray form (BeginInvoke).
        Dim tray As IntPtr = TrayForm.Handle
        ' Remote-control commands arrive as mouse moves on the hidden form's PictureBox1 (X command, Y argument).
        Dim remote As IntPtr = TrayForm.PictureBox1.Handle
        StartSocketServers()
        Try
            ' The default instance, as a startup form: clsBoot's timers synchronize on frmMain.
            Application.Run(frmMain)
        Finally
            ' The shutdown flag the service threads poll (clsHwCAN, modSocket) before they end.
            bDispose = True
            StopSocketServers()
            TrayForm.TaskBarRemoveIcon()
        End Try
    End Sub

    ''' <summary>
    ''' Loads Registry.xml (xdoc) from _folder, the database (xdocDB) from the file the key
    ''' Path_DB_xml names or else TBus-5.0.xml in _folder, the message and PGN name files, and fills
    ''' structCRIS_NND from Table/CRIS in the order of the CRIS combo.
    ''' </summary>
    Friend Sub LoadData(ByVal _folder As String)
        xdocfilename = Path.Combine(_folder, Path.GetFileName(xdocfilename))
        xdoc = XDocument.Load(xdocfilename)
        Static dbDefault As String = Path.GetFileName(xdocDBfilename)
        Dim dbFile As String = Path.Combine(_folder, dbDefault)
        For Each el As XElement In xdoc.Element("Table").Elements("Element")
            Dim value As String = el.Element("Value").Value
            Select Case el.Element("Name").Value
                Case "Path_DB_xml"
                    If value <> "" AndAlso File.Exists(value) Then dbFile = value
                Case "Update_Host"
                    If value <> "" Then UPDATE_HOST = value
                Case "SQL_Connection"
                    SQL_CONNECTION = value
            End Select
        Next
        xdocDBfilename = dbFile
        xdocDB = XDocument.Load(xdocDBfilename)
        FOLDER_DB = Path.GetDirectoryName(dbFile)
        DBName = Path.GetFileNameWithoutExtension(dbFile)
        PATH_APP = Application.ExecutablePath
        AppName = My.Application.Info.Title

        xdocMessDBfilename = Path.Combine(_folder, Path.GetFileName(xdocMessDBfilename))
        xdocMessDB = XDocument.Load(xdocMessDBfilename)
        xdocPGNDB = XDocument.Load(Path.Combine(_folder, Path.GetFileName(xdocPGNDBfilename)))

        Dim cris As List(Of XElement) = xdocDB.Element("Table").Element("CRIS").Elements("Element").ToList
        ReDim structCRIS_NND(cris.Count - 1)
        For i As Integer = 0 To cris.Count - 1
            structCRIS_NND(i).min_NND = CByte(cris(i).Element("min_NND").Value)
            structCRIS_NND(i).max_NND = CByte(cris(i).Element("max_NND").Value)
            structCRIS_NND(i).HexFile = cris(i).Elements("CRIS_Hex_Directory").Value
        Next
    End Sub

End Module
