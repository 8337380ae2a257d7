Imports System.IO
Imports System.Xml.Linq
Imports Xunit

Public Class StartTests

    Private Shared Function NewFolder(ByVal registry As String) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "syravik-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "Registry.xml"), "<Table>" & registry & "</Table>")
        File.WriteAllText(Path.Combine(dir, "MessDB.xml"), "<Table><Message/></Table>")
        File.WriteAllText(Path.Combine(dir, "PGNDB.xml"), "<Table><Message/></Table>")
        WriteDB(Path.Combine(dir, "TBus-5.0.xml"), 1)
        Return dir
    End Function

    Private Shared Sub WriteDB(ByVal file As String, ByVal first As Integer)
        IO.File.WriteAllText(file, "<Table><CRIS>" &
            "<Element><ID_CRIS>0</ID_CRIS><CRIS_Name>A</CRIS_Name><min_NND>" & first & "</min_NND><max_NND>31</max_NND><CRIS_Hex_Directory>hexA</CRIS_Hex_Directory></Element>" &
            "<Element><ID_CRIS>1</ID_CRIS><CRIS_Name>B</CRIS_Name><min_NND>32</min_NND><max_NND>63</max_NND></Element>" &
            "</CRIS></Table>")
    End Sub

    <Fact>
    Public Sub LoadData_ReadsFilesAndCrisTable()
        Dim dir As String = NewFolder("<Element><Name>Path_DB_xml</Name><Value></Value></Element>")
        SyraVik.modMain.LoadData(dir)

        Assert.Equal(Path.Combine(dir, "Registry.xml"), SyraVik.modStartUp.xdocfilename)
        Assert.Equal(Path.Combine(dir, "TBus-5.0.xml"), SyraVik.modStartUp.xdocDBfilename)
        Assert.Equal("TBus-5.0", SyraVik.modStartUp.DBName)
        Assert.NotNull(SyraVik.modStartUp.xdocMessDB.Element("Table").Element("Message"))
        Assert.Equal(2, SyraVik.modCC01.structCRIS_NND.Length)
        Assert.Equal(CByte(1), SyraVik.modCC01.structCRIS_NND(0).min_NND)
        Assert.Equal("hexA", SyraVik.modCC01.structCRIS_NND(0).HexFile)
        Assert.Equal(CByte(63), SyraVik.modCC01.structCRIS_NND(1).max_NND)
        ' find_CRIS maps a node to its group through the table.
        Assert.Equal(CByte(1), SyraVik.modCAN.find_CRIS(40))
    End Sub

    <Fact>
    Public Sub LoadData_FollowsPathDbXmlUpdateHostAndSqlConnection()
        Dim other As String = Path.Combine(Path.GetTempPath(), "syravik-db-" & Guid.NewGuid().ToString("N") & ".xml")
        WriteDB(other, 5)
        Dim dir As String = NewFolder("<Element><Name>Path_DB_xml</Name><Value>" & other & "</Value></Element>" &
                                      "<Element><Name>Update_Host</Name><Value>http://127.0.0.1:8090</Value></Element>" &
                                      "<Element><Name>SQL_Connection</Name><Value>Data Source=localhost</Value></Element>")
        SyraVik.modMain.LoadData(dir)

        Assert.Equal(other, SyraVik.modStartUp.xdocDBfilename)
        Assert.Equal(Path.GetDirectoryName(other), SyraVik.modStartUp.FOLDER_DB)
        Assert.Equal(CByte(5), SyraVik.modCC01.structCRIS_NND(0).min_NND)
        Assert.Equal("http://127.0.0.1:8090", SyraVik.modMain.UPDATE_HOST)
        Assert.Equal("Data Source=localhost", SyraVik.modMain.SQL_CONNECTION)
    End Sub

End Class
