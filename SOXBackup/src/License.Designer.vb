<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class License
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(License))
        Me.btnPurchase = New System.Windows.Forms.Button()
        Me.lblExpires = New System.Windows.Forms.Label()
        Me.dateExpiry = New System.Windows.Forms.DateTimePicker()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblActivationCode = New System.Windows.Forms.Label()
        Me.txtActivationCode = New System.Windows.Forms.TextBox()
        Me.lblLicensee = New System.Windows.Forms.Label()
        Me.txtLicensee = New System.Windows.Forms.TextBox()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.groProduct = New System.Windows.Forms.GroupBox()
        Me.lblSystemManagerVersion = New System.Windows.Forms.Label()
        Me.txtSystemManagerVersion = New System.Windows.Forms.TextBox()
        Me.lblClientID = New System.Windows.Forms.Label()
        Me.lblCompany = New System.Windows.Forms.Label()
        Me.txtClientID = New System.Windows.Forms.TextBox()
        Me.txtCompany = New System.Windows.Forms.TextBox()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.linkCompany = New System.Windows.Forms.LinkLabel()
        Me.linkLatestFeatures = New System.Windows.Forms.LinkLabel()
        Me.lblBuildNumber = New System.Windows.Forms.Label()
        Me.pictureBox1 = New System.Windows.Forms.PictureBox()
        Me.groupBox1.SuspendLayout()
        Me.groProduct.SuspendLayout()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnPurchase
        '
        Me.btnPurchase.Location = New System.Drawing.Point(3, 331)
        Me.btnPurchase.Name = "btnPurchase"
        Me.btnPurchase.Size = New System.Drawing.Size(90, 22)
        Me.btnPurchase.TabIndex = 9
        Me.btnPurchase.Text = "Purchase"
        Me.btnPurchase.UseVisualStyleBackColor = True
        '
        'lblExpires
        '
        Me.lblExpires.AutoSize = True
        Me.lblExpires.Location = New System.Drawing.Point(3, 303)
        Me.lblExpires.Name = "lblExpires"
        Me.lblExpires.Size = New System.Drawing.Size(61, 13)
        Me.lblExpires.TabIndex = 7
        Me.lblExpires.Text = "Expiry Date"
        '
        'dateExpiry
        '
        Me.dateExpiry.Enabled = False
        Me.dateExpiry.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dateExpiry.Location = New System.Drawing.Point(150, 297)
        Me.dateExpiry.Name = "dateExpiry"
        Me.dateExpiry.Size = New System.Drawing.Size(86, 20)
        Me.dateExpiry.TabIndex = 8
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnCancel.Location = New System.Drawing.Point(648, 331)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(92, 21)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(105, 331)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 22)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblActivationCode
        '
        Me.lblActivationCode.AutoSize = True
        Me.lblActivationCode.Location = New System.Drawing.Point(3, 274)
        Me.lblActivationCode.Name = "lblActivationCode"
        Me.lblActivationCode.Size = New System.Drawing.Size(44, 13)
        Me.lblActivationCode.TabIndex = 5
        Me.lblActivationCode.Text = "License"
        '
        'txtActivationCode
        '
        Me.txtActivationCode.Location = New System.Drawing.Point(150, 271)
        Me.txtActivationCode.Name = "txtActivationCode"
        Me.txtActivationCode.Size = New System.Drawing.Size(590, 20)
        Me.txtActivationCode.TabIndex = 6
        '
        'lblLicensee
        '
        Me.lblLicensee.AutoSize = True
        Me.lblLicensee.Location = New System.Drawing.Point(3, 248)
        Me.lblLicensee.Name = "lblLicensee"
        Me.lblLicensee.Size = New System.Drawing.Size(50, 13)
        Me.lblLicensee.TabIndex = 3
        Me.lblLicensee.Text = "Licensee"
        '
        'txtLicensee
        '
        Me.txtLicensee.Location = New System.Drawing.Point(150, 245)
        Me.txtLicensee.MaxLength = 60
        Me.txtLicensee.Name = "txtLicensee"
        Me.txtLicensee.Size = New System.Drawing.Size(590, 20)
        Me.txtLicensee.TabIndex = 4
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.label1)
        Me.groupBox1.Location = New System.Drawing.Point(6, 3)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(734, 52)
        Me.groupBox1.TabIndex = 0
        Me.groupBox1.TabStop = False
        '
        'label1
        '
        Me.label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label1.Location = New System.Drawing.Point(6, 13)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(720, 36)
        Me.label1.TabIndex = 0
        Me.label1.Text = "This product is licensed solely for use by employees of the licensee operating out" & _
    " of a single business location. Unauthorized use is subject to civil and criminal" & _
    " prosecution in many jurisdictions."
        '
        'groProduct
        '
        Me.groProduct.Controls.Add(Me.lblSystemManagerVersion)
        Me.groProduct.Controls.Add(Me.txtSystemManagerVersion)
        Me.groProduct.Controls.Add(Me.lblClientID)
        Me.groProduct.Controls.Add(Me.lblCompany)
        Me.groProduct.Controls.Add(Me.txtClientID)
        Me.groProduct.Controls.Add(Me.txtCompany)
        Me.groProduct.Controls.Add(Me.lblCopyright)
        Me.groProduct.Controls.Add(Me.linkCompany)
        Me.groProduct.Controls.Add(Me.linkLatestFeatures)
        Me.groProduct.Controls.Add(Me.lblBuildNumber)
        Me.groProduct.Controls.Add(Me.pictureBox1)
        Me.groProduct.Location = New System.Drawing.Point(3, 60)
        Me.groProduct.Name = "groProduct"
        Me.groProduct.Size = New System.Drawing.Size(737, 179)
        Me.groProduct.TabIndex = 2
        Me.groProduct.TabStop = False
        Me.groProduct.Text = "xProduct"
        '
        'lblSystemManagerVersion
        '
        Me.lblSystemManagerVersion.AutoSize = True
        Me.lblSystemManagerVersion.Location = New System.Drawing.Point(125, 104)
        Me.lblSystemManagerVersion.Name = "lblSystemManagerVersion"
        Me.lblSystemManagerVersion.Size = New System.Drawing.Size(124, 13)
        Me.lblSystemManagerVersion.TabIndex = 4
        Me.lblSystemManagerVersion.Text = "System Manager Version"
        '
        'txtSystemManagerVersion
        '
        Me.txtSystemManagerVersion.BackColor = System.Drawing.SystemColors.Control
        Me.txtSystemManagerVersion.Location = New System.Drawing.Point(255, 101)
        Me.txtSystemManagerVersion.MaxLength = 60
        Me.txtSystemManagerVersion.Name = "txtSystemManagerVersion"
        Me.txtSystemManagerVersion.Size = New System.Drawing.Size(471, 20)
        Me.txtSystemManagerVersion.TabIndex = 5
        '
        'lblClientID
        '
        Me.lblClientID.AutoSize = True
        Me.lblClientID.Location = New System.Drawing.Point(125, 155)
        Me.lblClientID.Name = "lblClientID"
        Me.lblClientID.Size = New System.Drawing.Size(47, 13)
        Me.lblClientID.TabIndex = 8
        Me.lblClientID.Text = "Client ID"
        '
        'lblCompany
        '
        Me.lblCompany.AutoSize = True
        Me.lblCompany.Location = New System.Drawing.Point(125, 130)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(51, 13)
        Me.lblCompany.TabIndex = 6
        Me.lblCompany.Text = "Company"
        '
        'txtClientID
        '
        Me.txtClientID.Location = New System.Drawing.Point(255, 152)
        Me.txtClientID.MaxLength = 60
        Me.txtClientID.Name = "txtClientID"
        Me.txtClientID.ReadOnly = True
        Me.txtClientID.Size = New System.Drawing.Size(471, 20)
        Me.txtClientID.TabIndex = 9
        Me.txtClientID.TabStop = False
        '
        'txtCompany
        '
        Me.txtCompany.BackColor = System.Drawing.SystemColors.Control
        Me.txtCompany.Location = New System.Drawing.Point(255, 126)
        Me.txtCompany.MaxLength = 60
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.Size = New System.Drawing.Size(471, 20)
        Me.txtCompany.TabIndex = 7
        '
        'lblCopyright
        '
        Me.lblCopyright.AutoSize = True
        Me.lblCopyright.Location = New System.Drawing.Point(125, 82)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(243, 13)
        Me.lblCopyright.TabIndex = 3
        Me.lblCopyright.Text = "x©  2010 Northbeam Software Inc. All rights reserved."
        '
        'linkCompany
        '
        Me.linkCompany.AutoSize = True
        Me.linkCompany.Location = New System.Drawing.Point(125, 60)
        Me.linkCompany.Name = "linkCompany"
        Me.linkCompany.Size = New System.Drawing.Size(100, 13)
        Me.linkCompany.TabIndex = 2
        Me.linkCompany.TabStop = True
        Me.linkCompany.Text = "Northbeam Home Page"
        '
        'linkLatestFeatures
        '
        Me.linkLatestFeatures.AutoSize = True
        Me.linkLatestFeatures.Location = New System.Drawing.Point(125, 38)
        Me.linkLatestFeatures.Name = "linkLatestFeatures"
        Me.linkLatestFeatures.Size = New System.Drawing.Size(85, 13)
        Me.linkLatestFeatures.TabIndex = 1
        Me.linkLatestFeatures.TabStop = True
        Me.linkLatestFeatures.Text = "xLatest Features"
        '
        'lblBuildNumber
        '
        Me.lblBuildNumber.AutoSize = True
        Me.lblBuildNumber.Location = New System.Drawing.Point(125, 19)
        Me.lblBuildNumber.Name = "lblBuildNumber"
        Me.lblBuildNumber.Size = New System.Drawing.Size(35, 13)
        Me.lblBuildNumber.TabIndex = 0
        Me.lblBuildNumber.Text = "xBuild"
        Me.lblBuildNumber.UseMnemonic = False
        '
        'pictureBox1
        '
        Me.pictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pictureBox1.Image = CType(resources.GetObject("pictureBox1.Image"), System.Drawing.Image)
        Me.pictureBox1.Location = New System.Drawing.Point(6, 19)
        Me.pictureBox1.Name = "pictureBox1"
        Me.pictureBox1.Size = New System.Drawing.Size(113, 113)
        Me.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pictureBox1.TabIndex = 7
        Me.pictureBox1.TabStop = False
        '
        'License
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(745, 358)
        Me.Controls.Add(Me.groProduct)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.btnPurchase)
        Me.Controls.Add(Me.lblExpires)
        Me.Controls.Add(Me.dateExpiry)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblActivationCode)
        Me.Controls.Add(Me.txtActivationCode)
        Me.Controls.Add(Me.lblLicensee)
        Me.Controls.Add(Me.txtLicensee)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 3)
        Me.Name = "License"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Northbeam License Information"
        Me.groupBox1.ResumeLayout(False)
        Me.groProduct.ResumeLayout(False)
        Me.groProduct.PerformLayout()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents btnPurchase As System.Windows.Forms.Button
    Private WithEvents lblExpires As System.Windows.Forms.Label
    Private WithEvents dateExpiry As System.Windows.Forms.DateTimePicker
    Private WithEvents btnCancel As System.Windows.Forms.Button
    Private WithEvents btnOK As System.Windows.Forms.Button
    Private WithEvents lblActivationCode As System.Windows.Forms.Label
    Private WithEvents txtActivationCode As System.Windows.Forms.TextBox
    Private WithEvents lblLicensee As System.Windows.Forms.Label
    Private WithEvents txtLicensee As System.Windows.Forms.TextBox
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents groProduct As System.Windows.Forms.GroupBox
    Private WithEvents lblSystemManagerVersion As System.Windows.Forms.Label
    Private WithEvents txtSystemManagerVersion As System.Windows.Forms.TextBox
    Private WithEvents lblClientID As System.Windows.Forms.Label
    Private WithEvents lblCompany As System.Windows.Forms.Label
    Private WithEvents txtClientID As System.Windows.Forms.TextBox
    Private WithEvents txtCompany As System.Windows.Forms.TextBox
    Private WithEvents lblCopyright As System.Windows.Forms.Label
    Private WithEvents linkCompany As System.Windows.Forms.LinkLabel
    Private WithEvents linkLatestFeatures As System.Windows.Forms.LinkLabel
    Private WithEvents lblBuildNumber As System.Windows.Forms.Label
    Private WithEvents pictureBox1 As System.Windows.Forms.PictureBox
End Class
