<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopUpMove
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
        GroupBox1 = New GroupBox()
        numadj = New NumericUpDown()
        Label1 = New Label()
        Button1 = New Button()
        GroupBox1.SuspendLayout()
        CType(numadj, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(numadj)
        GroupBox1.Controls.Add(Label1)
        GroupBox1.Location = New Point(46, 46)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(405, 134)
        GroupBox1.TabIndex = 0
        GroupBox1.TabStop = False
        GroupBox1.Text = "Movement Adjustment"
        ' 
        ' numadj
        ' 
        numadj.Location = New Point(239, 50)
        numadj.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        numadj.Name = "numadj"
        numadj.Size = New Size(120, 31)
        numadj.TabIndex = 2
        numadj.Value = New Decimal(New Integer() {10, 0, 0, 0})
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(42, 56)
        Label1.Name = "Label1"
        Label1.Size = New Size(180, 25)
        Label1.TabIndex = 0
        Label1.Text = "Adjustment Value"
        ' 
        ' Button1
        ' 
        Button1.Location = New Point(198, 186)
        Button1.Name = "Button1"
        Button1.Size = New Size(90, 37)
        Button1.TabIndex = 1
        Button1.Text = "Close"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' frmPopUpMove
        ' 
        AutoScaleDimensions = New SizeF(12F, 25F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(485, 256)
        ControlBox = False
        Controls.Add(Button1)
        Controls.Add(GroupBox1)
        FormBorderStyle = FormBorderStyle.FixedSingle
        Name = "frmPopUpMove"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Tile Movement Configuration"
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        CType(numadj, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents numadj As NumericUpDown
    Friend WithEvents Button1 As Button
End Class
