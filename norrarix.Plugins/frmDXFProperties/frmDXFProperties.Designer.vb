<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDXFProperties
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
        Me.chk3D = New System.Windows.Forms.CheckBox()
        Me.chkShowCode = New System.Windows.Forms.CheckBox()
        Me.txtLayerCode = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.numHeightCode = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.numColorCode = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.numRadiusPoint = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbCircle = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.numColorPoint = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtLayerPoint = New System.Windows.Forms.TextBox()
        Me.TBC = New System.Windows.Forms.TabControl()
        Me.pagePoint = New System.Windows.Forms.TabPage()
        Me.PageCode = New System.Windows.Forms.TabPage()
        Me.PageHeight = New System.Windows.Forms.TabPage()
        Me.chkShowHeight = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.numHeightHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.numColorHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtLayerHeight = New System.Windows.Forms.TextBox()
        Me.PageDescr = New System.Windows.Forms.TabPage()
        Me.chkShowDescr = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.numHeightDescr = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.numColorDescr = New System.Windows.Forms.NumericUpDown()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtLayerDescr = New System.Windows.Forms.TextBox()
        Me.btnGO = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numHeightCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numColorCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.numRadiusPoint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numColorPoint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TBC.SuspendLayout()
        Me.pagePoint.SuspendLayout()
        Me.PageCode.SuspendLayout()
        Me.PageHeight.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.numHeightHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numColorHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PageDescr.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.numHeightDescr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numColorDescr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chk3D
        '
        Me.chk3D.AutoSize = True
        Me.chk3D.Checked = True
        Me.chk3D.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk3D.Location = New System.Drawing.Point(12, 12)
        Me.chk3D.Name = "chk3D"
        Me.chk3D.Size = New System.Drawing.Size(142, 17)
        Me.chk3D.TabIndex = 0
        Me.chk3D.Text = "Δημιουργία 3D αρχείου"
        Me.chk3D.UseVisualStyleBackColor = True
        '
        'chkShowCode
        '
        Me.chkShowCode.AutoSize = True
        Me.chkShowCode.Checked = True
        Me.chkShowCode.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowCode.Location = New System.Drawing.Point(6, 6)
        Me.chkShowCode.Name = "chkShowCode"
        Me.chkShowCode.Size = New System.Drawing.Size(117, 17)
        Me.chkShowCode.TabIndex = 1
        Me.chkShowCode.Text = "Εμφάνιση κωδικού"
        Me.chkShowCode.UseVisualStyleBackColor = True
        '
        'txtLayerCode
        '
        Me.txtLayerCode.Location = New System.Drawing.Point(109, 22)
        Me.txtLayerCode.Name = "txtLayerCode"
        Me.txtLayerCode.Size = New System.Drawing.Size(199, 20)
        Me.txtLayerCode.TabIndex = 4
        Me.txtLayerCode.Text = "- Point Code"
        Me.txtLayerCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.numHeightCode)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.numColorCode)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtLayerCode)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 29)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(314, 104)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ιδιότητες σχεδίασης κωδικού"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Ύψος γραμμάτων"
        '
        'numHeightCode
        '
        Me.numHeightCode.DecimalPlaces = 2
        Me.numHeightCode.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numHeightCode.Location = New System.Drawing.Point(109, 74)
        Me.numHeightCode.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.numHeightCode.Name = "numHeightCode"
        Me.numHeightCode.Size = New System.Drawing.Size(199, 20)
        Me.numHeightCode.TabIndex = 7
        Me.numHeightCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numHeightCode.Value = New Decimal(New Integer() {9, 0, 0, 65536})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Χρώμα"
        '
        'numColorCode
        '
        Me.numColorCode.Location = New System.Drawing.Point(109, 48)
        Me.numColorCode.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numColorCode.Name = "numColorCode"
        Me.numColorCode.Size = New System.Drawing.Size(199, 20)
        Me.numColorCode.TabIndex = 5
        Me.numColorCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numColorCode.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Layer"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.numRadiusPoint)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.cmbCircle)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.numColorPoint)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.txtLayerPoint)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(314, 129)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Ιδιότητες σχεδίασης σημείου"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 103)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 13)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Ακτίνα"
        '
        'numRadiusPoint
        '
        Me.numRadiusPoint.DecimalPlaces = 2
        Me.numRadiusPoint.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numRadiusPoint.Location = New System.Drawing.Point(109, 101)
        Me.numRadiusPoint.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.numRadiusPoint.Name = "numRadiusPoint"
        Me.numRadiusPoint.Size = New System.Drawing.Size(199, 20)
        Me.numRadiusPoint.TabIndex = 9
        Me.numRadiusPoint.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numRadiusPoint.Value = New Decimal(New Integer() {3, 0, 0, 65536})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 77)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Κύκλος"
        '
        'cmbCircle
        '
        Me.cmbCircle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCircle.FormattingEnabled = True
        Me.cmbCircle.Items.AddRange(New Object() {"ΝΑΙ", "ΟΧΙ"})
        Me.cmbCircle.Location = New System.Drawing.Point(109, 74)
        Me.cmbCircle.Name = "cmbCircle"
        Me.cmbCircle.Size = New System.Drawing.Size(199, 21)
        Me.cmbCircle.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Χρώμα"
        '
        'numColorPoint
        '
        Me.numColorPoint.Location = New System.Drawing.Point(109, 48)
        Me.numColorPoint.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numColorPoint.Name = "numColorPoint"
        Me.numColorPoint.Size = New System.Drawing.Size(199, 20)
        Me.numColorPoint.TabIndex = 5
        Me.numColorPoint.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numColorPoint.Value = New Decimal(New Integer() {151, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(33, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Layer"
        '
        'txtLayerPoint
        '
        Me.txtLayerPoint.Location = New System.Drawing.Point(109, 22)
        Me.txtLayerPoint.Name = "txtLayerPoint"
        Me.txtLayerPoint.Size = New System.Drawing.Size(199, 20)
        Me.txtLayerPoint.TabIndex = 4
        Me.txtLayerPoint.Text = "- Point"
        Me.txtLayerPoint.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBC
        '
        Me.TBC.Controls.Add(Me.pagePoint)
        Me.TBC.Controls.Add(Me.PageCode)
        Me.TBC.Controls.Add(Me.PageHeight)
        Me.TBC.Controls.Add(Me.PageDescr)
        Me.TBC.Location = New System.Drawing.Point(12, 35)
        Me.TBC.Name = "TBC"
        Me.TBC.SelectedIndex = 0
        Me.TBC.Size = New System.Drawing.Size(334, 166)
        Me.TBC.TabIndex = 7
        '
        'pagePoint
        '
        Me.pagePoint.Controls.Add(Me.GroupBox2)
        Me.pagePoint.Location = New System.Drawing.Point(4, 22)
        Me.pagePoint.Name = "pagePoint"
        Me.pagePoint.Padding = New System.Windows.Forms.Padding(3)
        Me.pagePoint.Size = New System.Drawing.Size(326, 140)
        Me.pagePoint.TabIndex = 0
        Me.pagePoint.Text = "Σημείο"
        Me.pagePoint.UseVisualStyleBackColor = True
        '
        'PageCode
        '
        Me.PageCode.Controls.Add(Me.GroupBox1)
        Me.PageCode.Controls.Add(Me.chkShowCode)
        Me.PageCode.Location = New System.Drawing.Point(4, 22)
        Me.PageCode.Name = "PageCode"
        Me.PageCode.Padding = New System.Windows.Forms.Padding(3)
        Me.PageCode.Size = New System.Drawing.Size(326, 140)
        Me.PageCode.TabIndex = 1
        Me.PageCode.Text = "Κωδικός"
        Me.PageCode.UseVisualStyleBackColor = True
        '
        'PageHeight
        '
        Me.PageHeight.Controls.Add(Me.chkShowHeight)
        Me.PageHeight.Controls.Add(Me.GroupBox3)
        Me.PageHeight.Location = New System.Drawing.Point(4, 22)
        Me.PageHeight.Name = "PageHeight"
        Me.PageHeight.Padding = New System.Windows.Forms.Padding(3)
        Me.PageHeight.Size = New System.Drawing.Size(326, 140)
        Me.PageHeight.TabIndex = 2
        Me.PageHeight.Text = "Υψόμετρο"
        Me.PageHeight.UseVisualStyleBackColor = True
        '
        'chkShowHeight
        '
        Me.chkShowHeight.AutoSize = True
        Me.chkShowHeight.Checked = True
        Me.chkShowHeight.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowHeight.Location = New System.Drawing.Point(6, 6)
        Me.chkShowHeight.Name = "chkShowHeight"
        Me.chkShowHeight.Size = New System.Drawing.Size(117, 17)
        Me.chkShowHeight.TabIndex = 7
        Me.chkShowHeight.Text = "Εμφάνιση κωδικού"
        Me.chkShowHeight.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.numHeightHeight)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.numColorHeight)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.txtLayerHeight)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 29)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(314, 104)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Ιδιότητες σχεδίασης κωδικού"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 76)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(97, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Ύψος γραμμάτων"
        '
        'numHeightHeight
        '
        Me.numHeightHeight.DecimalPlaces = 2
        Me.numHeightHeight.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numHeightHeight.Location = New System.Drawing.Point(109, 74)
        Me.numHeightHeight.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.numHeightHeight.Name = "numHeightHeight"
        Me.numHeightHeight.Size = New System.Drawing.Size(199, 20)
        Me.numHeightHeight.TabIndex = 7
        Me.numHeightHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numHeightHeight.Value = New Decimal(New Integer() {75, 0, 0, 131072})
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 50)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(41, 13)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Χρώμα"
        '
        'numColorHeight
        '
        Me.numColorHeight.Location = New System.Drawing.Point(109, 48)
        Me.numColorHeight.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numColorHeight.Name = "numColorHeight"
        Me.numColorHeight.Size = New System.Drawing.Size(199, 20)
        Me.numColorHeight.TabIndex = 5
        Me.numColorHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numColorHeight.Value = New Decimal(New Integer() {112, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 25)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(33, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Layer"
        '
        'txtLayerHeight
        '
        Me.txtLayerHeight.Location = New System.Drawing.Point(109, 22)
        Me.txtLayerHeight.Name = "txtLayerHeight"
        Me.txtLayerHeight.Size = New System.Drawing.Size(199, 20)
        Me.txtLayerHeight.TabIndex = 4
        Me.txtLayerHeight.Text = "- Point Elevation"
        Me.txtLayerHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PageDescr
        '
        Me.PageDescr.Controls.Add(Me.chkShowDescr)
        Me.PageDescr.Controls.Add(Me.GroupBox4)
        Me.PageDescr.Location = New System.Drawing.Point(4, 22)
        Me.PageDescr.Name = "PageDescr"
        Me.PageDescr.Padding = New System.Windows.Forms.Padding(3)
        Me.PageDescr.Size = New System.Drawing.Size(326, 140)
        Me.PageDescr.TabIndex = 3
        Me.PageDescr.Text = "Περιγραφή"
        Me.PageDescr.UseVisualStyleBackColor = True
        '
        'chkShowDescr
        '
        Me.chkShowDescr.AutoSize = True
        Me.chkShowDescr.Location = New System.Drawing.Point(6, 6)
        Me.chkShowDescr.Name = "chkShowDescr"
        Me.chkShowDescr.Size = New System.Drawing.Size(117, 17)
        Me.chkShowDescr.TabIndex = 7
        Me.chkShowDescr.Text = "Εμφάνιση κωδικού"
        Me.chkShowDescr.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.numHeightDescr)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.numColorDescr)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.txtLayerDescr)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 29)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(314, 104)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Ιδιότητες σχεδίασης κωδικού"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 76)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(97, 13)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Ύψος γραμμάτων"
        '
        'numHeightDescr
        '
        Me.numHeightDescr.DecimalPlaces = 2
        Me.numHeightDescr.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numHeightDescr.Location = New System.Drawing.Point(109, 74)
        Me.numHeightDescr.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.numHeightDescr.Name = "numHeightDescr"
        Me.numHeightDescr.Size = New System.Drawing.Size(199, 20)
        Me.numHeightDescr.TabIndex = 7
        Me.numHeightDescr.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numHeightDescr.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 50)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(41, 13)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Χρώμα"
        '
        'numColorDescr
        '
        Me.numColorDescr.Location = New System.Drawing.Point(109, 48)
        Me.numColorDescr.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numColorDescr.Name = "numColorDescr"
        Me.numColorDescr.Size = New System.Drawing.Size(199, 20)
        Me.numColorDescr.TabIndex = 5
        Me.numColorDescr.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numColorDescr.Value = New Decimal(New Integer() {211, 0, 0, 0})
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 25)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(33, 13)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Layer"
        '
        'txtLayerDescr
        '
        Me.txtLayerDescr.Location = New System.Drawing.Point(109, 22)
        Me.txtLayerDescr.Name = "txtLayerDescr"
        Me.txtLayerDescr.Size = New System.Drawing.Size(199, 20)
        Me.txtLayerDescr.TabIndex = 4
        Me.txtLayerDescr.Text = "- Point Description"
        Me.txtLayerDescr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnGO
        '
        Me.btnGO.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnGO.Location = New System.Drawing.Point(267, 209)
        Me.btnGO.Name = "btnGO"
        Me.btnGO.Size = New System.Drawing.Size(75, 23)
        Me.btnGO.TabIndex = 8
        Me.btnGO.Text = "Δημιουργία"
        Me.btnGO.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Location = New System.Drawing.Point(12, 209)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "Ακύρωση"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'frmDXFProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(357, 244)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnGO)
        Me.Controls.Add(Me.TBC)
        Me.Controls.Add(Me.chk3D)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MinimizeBox = False
        Me.Name = "frmDXFProperties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Προτιμήσεις DXF"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numHeightCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numColorCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.numRadiusPoint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numColorPoint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TBC.ResumeLayout(False)
        Me.pagePoint.ResumeLayout(False)
        Me.PageCode.ResumeLayout(False)
        Me.PageCode.PerformLayout()
        Me.PageHeight.ResumeLayout(False)
        Me.PageHeight.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.numHeightHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numColorHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PageDescr.ResumeLayout(False)
        Me.PageDescr.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.numHeightDescr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numColorDescr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents chk3D As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowCode As System.Windows.Forms.CheckBox
    Friend WithEvents txtLayerCode As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents numHeightCode As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents numColorCode As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents numRadiusPoint As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbCircle As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents numColorPoint As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtLayerPoint As System.Windows.Forms.TextBox
    Friend WithEvents TBC As System.Windows.Forms.TabControl
    Friend WithEvents pagePoint As System.Windows.Forms.TabPage
    Friend WithEvents PageCode As System.Windows.Forms.TabPage
    Friend WithEvents PageHeight As System.Windows.Forms.TabPage
    Friend WithEvents chkShowHeight As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents numHeightHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents numColorHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtLayerHeight As System.Windows.Forms.TextBox
    Friend WithEvents PageDescr As System.Windows.Forms.TabPage
    Friend WithEvents chkShowDescr As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents numHeightDescr As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents numColorDescr As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtLayerDescr As System.Windows.Forms.TextBox
    Friend WithEvents btnGO As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
