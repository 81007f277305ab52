<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GasAnalyzerSimulation
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.NUD_Value1 = New System.Windows.Forms.NumericUpDown()
        Me.NUD_Value2 = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Lb_Address = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Tb_Unit2 = New System.Windows.Forms.TextBox()
        Me.Tb_Unit1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NUD_Value3 = New System.Windows.Forms.NumericUpDown()
        Me.NUD_Value4 = New System.Windows.Forms.NumericUpDown()
        Me.Tb_Unit3 = New System.Windows.Forms.TextBox()
        Me.Tb_Unit4 = New System.Windows.Forms.TextBox()
        CType(Me.NUD_Value1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD_Value2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.NUD_Value3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD_Value4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NUD_Value1
        '
        Me.NUD_Value1.DecimalPlaces = 1
        Me.NUD_Value1.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.NUD_Value1.Location = New System.Drawing.Point(81, 65)
        Me.NUD_Value1.Margin = New System.Windows.Forms.Padding(10)
        Me.NUD_Value1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NUD_Value1.Name = "NUD_Value1"
        Me.NUD_Value1.Size = New System.Drawing.Size(67, 20)
        Me.NUD_Value1.TabIndex = 3
        Me.NUD_Value1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NUD_Value2
        '
        Me.NUD_Value2.DecimalPlaces = 1
        Me.NUD_Value2.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.NUD_Value2.Location = New System.Drawing.Point(81, 120)
        Me.NUD_Value2.Margin = New System.Windows.Forms.Padding(10)
        Me.NUD_Value2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NUD_Value2.Name = "NUD_Value2"
        Me.NUD_Value2.Size = New System.Drawing.Size(69, 20)
        Me.NUD_Value2.TabIndex = 6
        Me.NUD_Value2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 65)
        Me.Label2.Margin = New System.Windows.Forms.Padding(10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Value 1:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 120)
        Me.Label3.Margin = New System.Windows.Forms.Padding(10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Value 2:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 10)
        Me.Label1.Margin = New System.Windows.Forms.Padding(10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Address :"
        '
        'Lb_Address
        '
        Me.Lb_Address.AutoSize = True
        Me.Lb_Address.Location = New System.Drawing.Point(81, 10)
        Me.Lb_Address.Margin = New System.Windows.Forms.Padding(10)
        Me.Lb_Address.Name = "Lb_Address"
        Me.Lb_Address.Size = New System.Drawing.Size(13, 13)
        Me.Lb_Address.TabIndex = 1
        Me.Lb_Address.Text = "0"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Tb_Unit2, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Tb_Unit1, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Lb_Address, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.NUD_Value1, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.NUD_Value2, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.NUD_Value3, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.NUD_Value4, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Tb_Unit3, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Tb_Unit4, 2, 4)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(240, 279)
        Me.TableLayoutPanel1.TabIndex = 6
        '
        'Tb_Unit2
        '
        Me.Tb_Unit2.Location = New System.Drawing.Point(170, 120)
        Me.Tb_Unit2.Margin = New System.Windows.Forms.Padding(10)
        Me.Tb_Unit2.Name = "Tb_Unit2"
        Me.Tb_Unit2.Size = New System.Drawing.Size(67, 20)
        Me.Tb_Unit2.TabIndex = 7
        '
        'Tb_Unit1
        '
        Me.Tb_Unit1.Location = New System.Drawing.Point(170, 65)
        Me.Tb_Unit1.Margin = New System.Windows.Forms.Padding(10)
        Me.Tb_Unit1.Name = "Tb_Unit1"
        Me.Tb_Unit1.Size = New System.Drawing.Size(67, 20)
        Me.Tb_Unit1.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 175)
        Me.Label4.Margin = New System.Windows.Forms.Padding(10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Value 3:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 230)
        Me.Label5.Margin = New System.Windows.Forms.Padding(10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(46, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Value 4:"
        '
        'NUD_Value3
        '
        Me.NUD_Value3.DecimalPlaces = 1
        Me.NUD_Value3.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.NUD_Value3.Location = New System.Drawing.Point(81, 175)
        Me.NUD_Value3.Margin = New System.Windows.Forms.Padding(10)
        Me.NUD_Value3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NUD_Value3.Name = "NUD_Value3"
        Me.NUD_Value3.Size = New System.Drawing.Size(69, 20)
        Me.NUD_Value3.TabIndex = 9
        Me.NUD_Value3.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NUD_Value4
        '
        Me.NUD_Value4.DecimalPlaces = 1
        Me.NUD_Value4.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.NUD_Value4.Location = New System.Drawing.Point(81, 230)
        Me.NUD_Value4.Margin = New System.Windows.Forms.Padding(10)
        Me.NUD_Value4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NUD_Value4.Name = "NUD_Value4"
        Me.NUD_Value4.Size = New System.Drawing.Size(69, 20)
        Me.NUD_Value4.TabIndex = 12
        Me.NUD_Value4.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Tb_Unit3
        '
        Me.Tb_Unit3.Location = New System.Drawing.Point(170, 175)
        Me.Tb_Unit3.Margin = New System.Windows.Forms.Padding(10)
        Me.Tb_Unit3.Name = "Tb_Unit3"
        Me.Tb_Unit3.Size = New System.Drawing.Size(67, 20)
        Me.Tb_Unit3.TabIndex = 10
        '
        'Tb_Unit4
        '
        Me.Tb_Unit4.Location = New System.Drawing.Point(170, 230)
        Me.Tb_Unit4.Margin = New System.Windows.Forms.Padding(10)
        Me.Tb_Unit4.Name = "Tb_Unit4"
        Me.Tb_Unit4.Size = New System.Drawing.Size(67, 20)
        Me.Tb_Unit4.TabIndex = 13
        '
        'GasAnalyzerSimulation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(240, 279)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GasAnalyzerSimulation"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "GA_Sim"
        Me.TopMost = True
        CType(Me.NUD_Value1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD_Value2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.NUD_Value3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD_Value4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents NUD_Value1 As NumericUpDown
    Friend WithEvents NUD_Value2 As NumericUpDown
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Lb_Address As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Tb_Unit2 As TextBox
    Friend WithEvents Tb_Unit1 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents NUD_Value3 As NumericUpDown
    Friend WithEvents NUD_Value4 As NumericUpDown
    Friend WithEvents Tb_Unit3 As TextBox
    Friend WithEvents Tb_Unit4 As TextBox
End Class
