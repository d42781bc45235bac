' Windows form that shows product, build and system details, lets the user enter a licensee and
' activation code, and accepts them only after validation. The constructor fills the controls from
' the passed LicenseInformation and the AccpacConfig instance. The OK handler writes the entered
' values into that same object, checks that the key is active and not expired, and puts the
' previous values back on failure. The Shown handler closes the form when the system is not
' installed, and the activation-code handlers keep the expiry picker in step with the typed key.
Imports LansaTra.AccpacAPI
Imports LansaTra.DBToolsLib

Public Class License
    Private ReadOnly _licenseInformation As LicenseInformation
    Private ReadOnly _title As String = Nothing
    Private ReadOnly _name As String = Nothing
    Private ReadOnly _url As String = Nothing

    Public Sub New(ByRef licenseInformation As LicenseInformation, name As String, title As String, url As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _title = title
        _name = name
        _url = url

        _licenseInformation = licenseInformation

        ' A null or empty title or name both fall back to the application title; t only feeds the
        ' features link text, while n feeds the caption and product group box.
        Dim t As String = If(Not String.IsNullOrEmpty(_title), _title, My.Application.Info.Title)
        Dim n As String = If(Not String.IsNullOrEmpty(_name), _name, My.Application.Info.Title)
        ' This caption is later replaced when the Load event applies the resource title format.
        Text = String.Format("About {0}", n)
        groProduct.Text = n
        lblBuildNumber.Text = Tools.BuildNumber
        lblCopyright.Text = My.Application.Info.Copyright

        linkLatestFeatures.Text = String.Format("The Latest {0} Features", t)

        Dim accpacConfig As AccpacConfig = AccpacConfig.GetInstance()

        If accpacConfig.IsInstalled Then
            txtSystemManagerVersion.Text = accpacConfig.GetVersionString("ENG")
            txtCompany.Text = accpacConfig.ClientName
            txtClientID.Text = accpacConfig.ClientID
        End If

        txtLicensee.Text = _licenseInformation.Licensee

        ' Under the newer method the licensee is the license's client name and is locked;
        ' otherwise the stored licensee is shown, and the client name is used only when it is
        ' empty.
        If _licenseInformation.ActiveNewMethod() Then
            txtLicensee.Text = _licenseInformation.SageClientName
            txtLicensee.ReadOnly = True
            txtLicensee.BackColor = txtClientID.BackColor
            txtLicensee.TabStop = False

            If txtLicensee.Enabled Then
                txtLicensee.Focus()
            End If
        ElseIf String.IsNullOrEmpty(txtLicensee.Text) Then
            txtLicensee.Text = _licenseInformation.SageClientName
        End If

        txtActivationCode.Text = _licenseInformation.FormattedLicenseKey
        dateExpiry.Value = _licenseInformation.DateExpired
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' Now 
        ' 1) check if active
        ' 2) if not active, check if the product code of the entered key matches the current product code

        Dim backupLicensee As String = _licenseInformation.Licensee
        ' Saved so that a rejected key leaves the license object holding its earlier licensee and
        ' key.
        Dim backupLicenseKey As String = _licenseInformation.LicenseKey

        _licenseInformation.Licensee = txtLicensee.Text
        _licenseInformation.LicenseKey = txtActivationCode.Text

        ' A key that fails is retested on a new object carrying the same licensee and key plus the
        ' current product code. That result only chooses which error message appears, and in both
        ' cases the old values are restored.
        If Not _licenseInformation.Active() Then
            Dim inactiveLicense As New LicenseInformation With {
                .Licensee = _licenseInformation.Licensee,
                .LicenseKey = _licenseInformation.LicenseKey}
            inactiveLicense.AddProductCode(_licenseInformation.ProductCode)

            If inactiveLicense.Active() Then
                MsgBox(String.Format(My.Resources.MSG_LICENSE_KEY_FOR_ANOTHER_PRODUCT, Application.ProductName), MsgBoxStyle.Exclamation, My.Resources.MSG_TITLE_ERROR)
            Else
                MsgBox(String.Format(My.Resources.MSG_INVALID_LICENSE_KEY, Application.ProductName), MsgBoxStyle.Exclamation, My.Resources.MSG_TITLE_ERROR)
            End If

            _licenseInformation.Licensee = backupLicensee
            _licenseInformation.LicenseKey = backupLicenseKey

            Return
        End If

        ' Any nonzero result from Expired(0) counts as expired, and the entered values are rolled
        ' back just as for an inactive key.
        If _licenseInformation.Expired(0) <> 0 Then
            MsgBox(String.Format(My.Resources.MSG_LICENSE_KEY_EXPIRED, Application.ProductName), MsgBoxStyle.Exclamation, My.Resources.MSG_TITLE_ERROR)
            _licenseInformation.Licensee = backupLicensee
            _licenseInformation.LicenseKey = backupLicenseKey

            Return
        End If

        ' Only this path reports OK, so a ShowDialog caller can treat OK as meaning the license
        ' object now holds the accepted values.
        DialogResult = DialogResult.OK

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel

        Me.Close()
    End Sub

    Private Sub btnPurchase_Click(sender As Object, e As EventArgs) Handles btnPurchase.Click
        Tools.OpenDocument(My.Settings.URLPurchase)
    End Sub

    Private Sub License_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Text = String.Format(My.Resources.TITLE_LICENSE_FORM, Application.ProductName)
    End Sub

    Private Sub txtActivationCode_TextChanged(sender As Object, e As EventArgs) Handles txtActivationCode.TextChanged
        Try
            ' Dashes are removed, and the eight characters starting at zero-based index 12 are
            ' read as yyyyMMdd, so the dash-free key needs at least 20 characters.
            Dim s As String = txtActivationCode.Text.Replace("-", String.Empty).Substring(12, 8)
            dateExpiry.Value = DateTime.ParseExact(s, "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            ' A key that is too short or has no valid date throws, and the picker then shows the
            ' current moment instead.
            dateExpiry.Value = DateTime.Now
        End Try
    End Sub

    Private Sub txtActivationCode_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtActivationCode.Validating
        ' Trimming changes Text, which raises TextChanged again and re-derives the expiry date.
        txtActivationCode.Text = txtActivationCode.Text.Trim()
    End Sub

    Private Sub License_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim accpacConfig As AccpacConfig = AccpacConfig.GetInstance()

        ' This runs in Shown, after the form is displayed, so the error appears over the form
        ' before it closes.
        If Not accpacConfig.IsInstalled Then
            MessageBox.Show(String.Format(My.Resources.MSG_ACCPAC_NOT_INSTALLED, Application.ProductName), My.Resources.MSG_TITLE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)

            Me.Close()
        End If
    End Sub

    Private Sub linkLatestFeatures_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkLatestFeatures.LinkClicked
        ' Opens the url given to the constructor, which may be Nothing.
        Tools.OpenDocument(_url)
    End Sub

    Private Sub linkCompany_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkCompany.LinkClicked
        Tools.OpenDocument(My.Settings.URLLansaTra)
    End Sub

End Class
