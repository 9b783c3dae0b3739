<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditor))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblPrivateFunction = New System.Windows.Forms.Label()
        Me.lblSmartpointVersion = New System.Windows.Forms.Label()
        Me.lblViewpointVersion = New System.Windows.Forms.Label()
        Me.lblClientIdentitier = New System.Windows.Forms.Label()
        Me.bConfiguration = New System.Windows.Forms.GroupBox()
        Me.txtOriginateConnectionName = New System.Windows.Forms.TextBox()
        Me.txtSecondaryIPC = New System.Windows.Forms.TextBox()
        Me.txtPrimaryIPC = New System.Windows.Forms.TextBox()
        Me.txtClientIdentifier = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bConfiguration.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblPrivateFunction
        '
        resources.ApplyResources(Me.lblPrivateFunction, "lblPrivateFunction")
        Me.lblPrivateFunction.Name = "lblPrivateFunction"
        '
        'lblSmartpointVersion
        '
        resources.ApplyResources(Me.lblSmartpointVersion, "lblSmartpointVersion")
        Me.lblSmartpointVersion.Name = "lblSmartpointVersion"
        '
        'lblViewpointVersion
        '
        resources.ApplyResources(Me.lblViewpointVersion, "lblViewpointVersion")
        Me.lblViewpointVersion.Name = "lblViewpointVersion"
        '
        'lblClientIdentitier
        '
        resources.ApplyResources(Me.lblClientIdentitier, "lblClientIdentitier")
        Me.lblClientIdentitier.Name = "lblClientIdentitier"
        '
        'bConfiguration
        '
        Me.bConfiguration.Controls.Add(Me.txtOriginateConnectionName)
        Me.bConfiguration.Controls.Add(Me.txtSecondaryIPC)
        Me.bConfiguration.Controls.Add(Me.txtPrimaryIPC)
        Me.bConfiguration.Controls.Add(Me.txtClientIdentifier)
        Me.bConfiguration.Controls.Add(Me.Label2)
        Me.bConfiguration.Controls.Add(Me.Label1)
        Me.bConfiguration.Controls.Add(Me.lblClientIdentitier)
        resources.ApplyResources(Me.bConfiguration, "bConfiguration")
        Me.bConfiguration.Name = "bConfiguration"
        Me.bConfiguration.TabStop = False
        '
        'txtOriginateConnectionName
        '
        resources.ApplyResources(Me.txtOriginateConnectionName, "txtOriginateConnectionName")
        Me.txtOriginateConnectionName.Name = "txtOriginateConnectionName"
        '
        'txtSecondaryIPC
        '
        resources.ApplyResources(Me.txtSecondaryIPC, "txtSecondaryIPC")
        Me.txtSecondaryIPC.Name = "txtSecondaryIPC"
        '
        'txtPrimaryIPC
        '
        resources.ApplyResources(Me.txtPrimaryIPC, "txtPrimaryIPC")
        Me.txtPrimaryIPC.Name = "txtPrimaryIPC"
        '
        'txtClientIdentifier
        '
        resources.ApplyResources(Me.txtClientIdentifier, "txtClientIdentifier")
        Me.txtClientIdentifier.Name = "txtClientIdentifier"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'frmEditor
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.bConfiguration)
        Me.Controls.Add(Me.lblViewpointVersion)
        Me.Controls.Add(Me.lblSmartpointVersion)
        Me.Controls.Add(Me.lblPrivateFunction)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmEditor"
        Me.ShowIcon = False
        Me.bConfiguration.ResumeLayout(False)
        Me.bConfiguration.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblPrivateFunction As System.Windows.Forms.Label
    Friend WithEvents lblSmartpointVersion As System.Windows.Forms.Label
    Friend WithEvents lblViewpointVersion As System.Windows.Forms.Label
    Friend WithEvents lblClientIdentitier As System.Windows.Forms.Label
    Friend WithEvents bConfiguration As System.Windows.Forms.GroupBox
    Friend WithEvents txtSecondaryIPC As System.Windows.Forms.TextBox
    Friend WithEvents txtPrimaryIPC As System.Windows.Forms.TextBox
    Friend WithEvents txtClientIdentifier As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtOriginateConnectionName As System.Windows.Forms.TextBox

End Class
