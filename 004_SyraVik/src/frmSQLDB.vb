' Loads the history rows for one serial number and type string into a grid, and supplies a
' comparer for sorting such rows. On Load the form sizes itself around the grid and starts a
' BackgroundWorker that runs the GetHistory stored procedure. The worker passes each record into
' the grid through Invoke, because the grid belongs to the UI thread. The reader and connection
' are closed in Finally whether or not the query succeeds.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class frmSQLDB
    Private serialNumber As String = ""
    Private typeStr As String = ""
    Private myConn As SqlConnection
    Private myCmd As SqlCommand
    Private myReader As SqlDataReader
    Private results As String = ""
    Dim connectionstring As String = SQL_CONNECTION

    Public Sub New(serial As String, type As String)
        serialNumber = serial
        typeStr = type

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().

    End Sub

    Private Sub frmSQLDB_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DataGridView1.Location = New Point(0, 0)
        ' The form gets a 20 by 40 pixel margin around the grid, so a 600x300 grid gives a 620x340
        ' form. The Resize this causes then stretches the grid to 620x340.
        Me.Size = DataGridView1.Size + New Size(20, 40)
        Dim bwConnectToSQLDB As New BackgroundWorker
        AddHandler bwConnectToSQLDB.DoWork, AddressOf bwConnectToSQLDB_DoWork
        bwConnectToSQLDB.RunWorkerAsync()
    End Sub

    Private Sub bwConnectToSQLDB_DoWork(sender As Object, e As DoWorkEventArgs)
        Try
            myConn = New SqlConnection(connectionstring)
            myCmd = myConn.CreateCommand()
            ' Both values go in as parameters rather than as SQL text, and a Nothing field is sent
            ' as an empty string.
            myCmd.CommandText = "EXEC [dbo].[GetHistory] @serial = @serial, @idString = @idString"
            myCmd.Parameters.AddWithValue("@serial", If(serialNumber, ""))
            myCmd.Parameters.AddWithValue("@idString", If(typeStr, ""))
            myConn.Open()
            myReader = myCmd.ExecuteReader()

            While myReader.Read

                ' A new row is added and made current first, because every cell write below
                ' addresses CurrentRow rather than a saved index.
                DataGridView1.Invoke(Sub()
                                         DataGridView1.Rows.Add()
                                         DataGridView1.CurrentCell = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0)
                                     End Sub)

                ' Columns 0 to 12 are filled, so the grid needs at least 13 columns. Column 9 is
                ' read as a date-time and all the others as strings.
                For i As Int16 = 0 To 12
                    Try
                        If i = 9 Then
                            DataGridView1.Invoke(Sub()
                                                     Try
                                                         ' Shows the short date, a space and the long time,
                                                         ' plus the same tab and line feed the string cells
                                                         ' get. A NULL or non-date value lands in the Catch.
                                                         DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(i).Value = myReader.GetDateTime(i).ToShortDateString & " " & myReader.GetDateTime(i).ToLongTimeString & vbTab & vbLf
                                                     Catch ex As Exception
                                                         DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(i).Value = "Не удалось получить данные"
                                                     End Try
                                                 End Sub)
                        Else
                            DataGridView1.Invoke(Sub()
                                                     Try
                                                         DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(i).Value = myReader.GetString(i) & vbTab & vbLf
                                                     Catch ex As Exception
                                                         ' Any read failure, NULL included, puts the fixed
                                                         ' "failed to get data" text in the cell, so the rest
                                                         ' of the row is still filled.
                                                         DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(i).Value = "Не удалось получить данные"
                                                     End Try
                                                 End Sub)
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End While

        Catch ex As Exception
            MessageBox.Show("Не удалось получить данные: " & ex.Message)
        Finally
            If myReader IsNot Nothing Then myReader.Close()
            If myConn IsNot Nothing Then myConn.Close()
        End Try
    End Sub

    Private Sub frmSQLDB_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        DataGridView1.Height = Me.Height
        DataGridView1.Width = Me.Width
    End Sub
End Class

''' <summary>
''' Orders grid rows by the last two characters of the cell at index rowtocompare, then by the whole
''' text when those tie. In ascending order "B-05" comes before "A-17", because "05" sorts before
''' "17".
''' </summary>
Public Class IDCompare
    Implements IComparer

    Private sortOrderModifier As Integer = 1
    Private rowtocompare As Integer = 1

    Public Sub New(sortOrder As System.Windows.Forms.SortOrder, row As Integer)
        rowtocompare = row
        If sortOrder = System.Windows.Forms.SortOrder.Descending Then
            sortOrderModifier = -1
        ElseIf sortOrder = System.Windows.Forms.SortOrder.Ascending Then
            sortOrderModifier = 1
        End If
    End Sub

    Public Function Compare(X As Object, Y As Object) As Integer Implements IComparer.Compare
        Dim firstRow As DataGridViewRow = CType(X, DataGridViewRow)
        Dim secondRow As DataGridViewRow = CType(Y, DataGridViewRow)
        ' Both cells must hold a non-null value at least two characters long for ToString and
        ' Substring to succeed.
        Dim firstValue As String = firstRow.Cells(rowtocompare).Value.ToString()
        Dim secondValue As String = secondRow.Cells(rowtocompare).Value.ToString()
        Dim compareResult As Integer = String.Compare(firstValue.Substring(firstValue.Length - 2), secondValue.Substring(secondValue.Length - 2))
        If compareResult = 0 Then
            compareResult = String.Compare(firstValue, secondValue)
        End If
        ' Multiplying by -1 reverses the order for Descending. None leaves the multiplier at 1,
        ' which sorts ascending.
        Return compareResult * sortOrderModifier
    End Function
End Class
