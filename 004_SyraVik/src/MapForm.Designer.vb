Partial Public Class MapForm
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try

            If disposing Then
                If Not (Me.IsDisposed) Then
                    Try
                        If Not (Me.IsDisposed) Then
                            If SplitContainer1 IsNot Nothing AndAlso SplitContainer1.Panel2.Controls.Count > 0 Then
                                SplitContainer1.Panel2.Controls.Clear()
                            End If
                        End If

                    Catch ex As Exception
                    End Try


                    Try
                        If Not m_mapcontrol Is Nothing Then
                            m_mapcontrol.Dispose()
                            m_mapcontrol = Nothing
                        End If

                    Catch ex As Exception
                    End Try

                    Try
                        'Освободить управляемые ресурсы
                        If components IsNot Nothing Then
                            components.Dispose()
                        End If

                    Catch ex As Exception
                    End Try

                End If

            End If
        Finally
            MyBase.Dispose(disposing)
        End Try

    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    Private WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    'Является обязательной для конструктора форм Windows Forms
    'Можно изменить с помощью конструктора форм Windows Form.  
    'Не изменяйте его с помощью редактора исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer1.Size = New System.Drawing.Size(660, 349)
        Me.SplitContainer1.SplitterDistance = 116
        Me.SplitContainer1.SplitterWidth = 2
        Me.SplitContainer1.TabIndex = 0
        '
        'MapForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(660, 349)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "MapForm"
        Me.Text = "Карта"
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
