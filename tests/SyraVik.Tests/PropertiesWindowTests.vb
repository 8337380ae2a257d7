Imports System.IO
Imports System.Xml.Linq
Imports Xunit

Public Class PropertiesWindowTests

    ''' <summary>tsbPref's frmProperties lists this machine's addresses; checking one saves Host_IP and reconnects.</summary>
    <Fact>
    Public Sub Properties_CheckedAddressBecomesHostIpAndReconnects()
        Dim dir As String = UpdateCheckTests.LoadCopy()
        Dim ids As New List(Of Integer)
        Dim onReconnect As SyraVik.clsEventsCAN.evReconnectCANEventHandler = Sub(id As Integer) ids.Add(id)
        AddHandler SyraVik.modStartUp.evCAN.evReconnectCAN, onReconnect
        Try
            Using frm As New SyraVik.frmProperties
                Dim h As IntPtr = frm.lwTabModule.Handle
                Dim last As Integer = frm.lwTabModule.Items.Count - 1
                Assert.True(last >= 0)
                frm.lwTabModule.Items(last).Selected = True
                frm.lwTabModule.Items(last).Checked = True
                Dim ip As String = frm.lwTabModule.Items(last).Text
                Assert.Equal({last}, ids.ToArray())
                Assert.Equal(last, SyraVik.modSyraVikSock.ID_NET_INTERFACE)
                Dim saved As XDocument = XDocument.Load(Path.Combine(dir, "Registry.xml"))
                Assert.Equal(ip, saved.Root.Elements("Element").First(Function(x) x.Element("Name").Value = "Host_IP").Element("Value").Value)
            End Using
        Finally
            RemoveHandler SyraVik.modStartUp.evCAN.evReconnectCAN, onReconnect
        End Try
    End Sub

End Class
