' Lists the local machine's IP addresses, as resolved through DNS for its host name, in a
' checkable list view and lets the user pick one as the network interface. Picking a row stores
' that address in the Host_IP element of the shared XML settings document and saves the file. The
' address is then read back to check the matching row, record its index in ID_NET_INTERFACE and
' ask evCAN to reconnect on that index. The constructor wires the check handler only after the
' list is filled, and the handler detaches itself while it changes check marks.
Imports System.Net
Imports System.Net.Sockets


Public Class frmProperties
    ''' <summary>
    ''' Обработка Checked на листинговом Изменеие элемента - для получения корректного событие отключили EventItemChacked а затем подключили
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lwTabModule_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs)
        ' Detached first because setting Checked below would raise ItemChecked again and re-enter
        ' this handler; the Finally reattaches it even when a step throws.
        RemoveHandler lwTabModule.ItemChecked, AddressOf Me.lwTabModule_ItemChecked
        Try

        Dim lw As ListView = sender
        Dim i As Integer
        ' Clears every mark so that only rows matching the stored address end up checked.
        For i = 0 To lw.Items.Count - 1
            lw.Items.Item(i).Checked = False
        Next
        ' Only a single selected row is written; with no selection the previously stored Host_IP
        ' stays and is re-checked below.
        If lw.SelectedItems.Count = 1 Then
            i = lw.SelectedItems(0).Index
            For Each xe As XElement In xdoc.Element("Table").Elements("Element")
                Dim name As String = xe.Element("Name").Value
                If name = "Host_IP" Then
                    xe.Element("Value").Value = lw.Items.Item(lw.SelectedItems(0).Index).SubItems(0).Text
                End If
            Next
            xdoc.Save(xdocfilename)
        End If

        Try
            Dim my_host_ip As String = ""
            For Each xe As XElement In xdoc.Element("Table").Elements("Element")
                Dim name As String = xe.Element("Name").Value
                If name = "Host_IP" Then
                    my_host_ip = xe.Element("Value").Value.ToString
                End If
            Next
            ' Every row whose address equals the stored one is checked and raises a reconnect, so
            ' ID_NET_INTERFACE ends at the last such index.
            For i = 0 To lwTabModule.Items.Count - 1
                ' Если IP совпадает с настройками то Checked
                If lwTabModule.Items(i).SubItems(0).Text = my_host_ip Then
                    lwTabModule.Items(i).Checked = True
                    ID_NET_INTERFACE = i
                    evCAN.CauseEvent_evReconnectCAN(i)
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        Finally
        AddHandler lwTabModule.ItemChecked, AddressOf Me.lwTabModule_ItemChecked
        End Try

    End Sub
    ''' <summary>
    ''' Изменения
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lwTabModule_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lwTabModule.SelectedIndexChanged

    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Try
            Dim iphe As IPHostEntry = Dns.GetHostEntry(Dns.GetHostName())
            Console.WriteLine("Host name : " + iphe.HostName)
            Console.WriteLine("IP address List : ")
            Dim i As Integer
            ' Each address becomes one row, with the address text in column 0 and the host name in
            ' column 1.
            For i = 0 To iphe.AddressList.Length - 1
                lwTabModule.Items.Add(iphe.AddressList(i).ToString)
                lwTabModule.Items(i).SubItems.Add(iphe.HostName)
            Next
        Catch e As SocketException
        Catch e As ArgumentNullException
        Catch e As Exception
        Finally
            ' Runs even when resolution failed, stretching column 1 over whatever width column 0
            ' leaves.
            lwTabModule.Columns.Item(1).Width = lwTabModule.Width - lwTabModule.Columns.Item(0).Width
        End Try
        ' Attached after the rows are added, so it handles only check changes made after
        ' construction.
        AddHandler lwTabModule.ItemChecked, AddressOf Me.lwTabModule_ItemChecked
    End Sub


End Class
