<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmResults
    Inherits Telerik.WinControls.UI.ShapedForm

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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblDocket = New Telerik.WinControls.UI.RadLabel()
        Me.lblDotNr = New Telerik.WinControls.UI.RadLabel()
        Me.lblDBA = New Telerik.WinControls.UI.RadLabel()
        Me.lblLocation = New Telerik.WinControls.UI.RadLabel()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.btnGetReport = New Telerik.WinControls.UI.RadButton()
        Me.imgClose = New System.Windows.Forms.PictureBox()
        Me.lblStatus = New Telerik.WinControls.UI.RadLabel()
        CType(Me.lblDocket, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblDotNr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblDBA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnGetReport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(26, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(123, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "USDOT Number:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(30, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(119, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Docket Number:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(61, 99)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 16)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "DBA Name:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(67, 124)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(82, 16)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "City, State:"
        '
        'lblDocket
        '
        Me.lblDocket.Location = New System.Drawing.Point(151, 75)
        Me.lblDocket.Name = "lblDocket"
        Me.lblDocket.Size = New System.Drawing.Size(58, 18)
        Me.lblDocket.TabIndex = 8
        Me.lblDocket.Text = "RadLabel1"
        '
        'lblDotNr
        '
        Me.lblDotNr.Location = New System.Drawing.Point(151, 50)
        Me.lblDotNr.Name = "lblDotNr"
        Me.lblDotNr.Size = New System.Drawing.Size(58, 18)
        Me.lblDotNr.TabIndex = 9
        Me.lblDotNr.Text = "RadLabel1"
        '
        'lblDBA
        '
        Me.lblDBA.Location = New System.Drawing.Point(151, 100)
        Me.lblDBA.Name = "lblDBA"
        Me.lblDBA.Size = New System.Drawing.Size(58, 18)
        Me.lblDBA.TabIndex = 9
        Me.lblDBA.Text = "RadLabel1"
        '
        'lblLocation
        '
        Me.lblLocation.Location = New System.Drawing.Point(151, 125)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(58, 18)
        Me.lblLocation.TabIndex = 10
        Me.lblLocation.Text = "RadLabel2"
        '
        'txtName
        '
        Me.txtName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtName.Location = New System.Drawing.Point(12, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.ReadOnly = True
        Me.txtName.Size = New System.Drawing.Size(434, 19)
        Me.txtName.TabIndex = 0
        Me.txtName.TabStop = False
        Me.txtName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnGetReport
        '
        Me.btnGetReport.BackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnGetReport.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnGetReport.CausesValidation = False
        Me.btnGetReport.DisplayStyle = Telerik.WinControls.DisplayStyle.Image
        Me.btnGetReport.Image = My.Resources.Resources.GetReport
        Me.btnGetReport.Location = New System.Drawing.Point(360, 153)
        Me.btnGetReport.Name = "btnGetReport"
        Me.btnGetReport.Size = New System.Drawing.Size(98, 31)
        Me.btnGetReport.TabIndex = 0
        CType(Me.btnGetReport.GetChildAt(0), Telerik.WinControls.UI.RadButtonElement).Image = My.Resources.Resources.GetReport
        CType(Me.btnGetReport.GetChildAt(0), Telerik.WinControls.UI.RadButtonElement).DisplayStyle = Telerik.WinControls.DisplayStyle.Image
        CType(Me.btnGetReport.GetChildAt(0).GetChildAt(0), Telerik.WinControls.Primitives.FillPrimitive).BackColor2 = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        CType(Me.btnGetReport.GetChildAt(0).GetChildAt(0), Telerik.WinControls.Primitives.FillPrimitive).BackColor3 = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        CType(Me.btnGetReport.GetChildAt(0).GetChildAt(0), Telerik.WinControls.Primitives.FillPrimitive).BackColor4 = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        CType(Me.btnGetReport.GetChildAt(0).GetChildAt(0), Telerik.WinControls.Primitives.FillPrimitive).BackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        CType(Me.btnGetReport.GetChildAt(0).GetChildAt(1).GetChildAt(0), Telerik.WinControls.Primitives.ImagePrimitive).TransparentColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        CType(Me.btnGetReport.GetChildAt(0).GetChildAt(2), Telerik.WinControls.Primitives.BorderPrimitive).LeftColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        CType(Me.btnGetReport.GetChildAt(0).GetChildAt(2), Telerik.WinControls.Primitives.BorderPrimitive).TopColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        CType(Me.btnGetReport.GetChildAt(0).GetChildAt(2), Telerik.WinControls.Primitives.BorderPrimitive).RightColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        CType(Me.btnGetReport.GetChildAt(0).GetChildAt(2), Telerik.WinControls.Primitives.BorderPrimitive).BottomColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        CType(Me.btnGetReport.GetChildAt(0).GetChildAt(2), Telerik.WinControls.Primitives.BorderPrimitive).BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Custom
        CType(Me.btnGetReport.GetChildAt(0).GetChildAt(2), Telerik.WinControls.Primitives.BorderPrimitive).ForeColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'imgClose
        '
        Me.imgClose.BackgroundImage = My.Resources.Resources.Close
        Me.imgClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.imgClose.Location = New System.Drawing.Point(452, 5)
        Me.imgClose.Name = "imgClose"
        Me.imgClose.Size = New System.Drawing.Size(15, 14)
        Me.imgClose.TabIndex = 11
        Me.imgClose.TabStop = False
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(12, 165)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(39, 18)
        Me.lblStatus.TabIndex = 12
        Me.lblStatus.Text = "Ready"
        Me.lblStatus.Visible = False
        '
        'FrmResults
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(470, 187)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.btnGetReport)
        Me.Controls.Add(Me.imgClose)
        Me.Controls.Add(Me.lblLocation)
        Me.Controls.Add(Me.lblDBA)
        Me.Controls.Add(Me.lblDotNr)
        Me.Controls.Add(Me.lblDocket)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "FrmResults"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FrmResults"
        CType(Me.lblDocket, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblDotNr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblDBA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblLocation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnGetReport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblDocket As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblDotNr As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblDBA As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblLocation As Telerik.WinControls.UI.RadLabel
    Friend WithEvents imgClose As System.Windows.Forms.PictureBox
    Friend WithEvents btnGetReport As Telerik.WinControls.UI.RadButton
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblStatus As Telerik.WinControls.UI.RadLabel

End Class
