<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMT2901_抽出表示
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.CntFP1 = New cntFkeyPanel.cntFkeyPanel
        Me.CntHP1 = New cntHaedPanel.cntHeadPanel
        Me.dgvMT2901 = New System.Windows.Forms.DataGridView
        Me.FLAG = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.TENPO = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TENPONM = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CD = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.NM = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.STRDATE = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ENDDATE = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COUNT = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.KEIHI = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.MEMO = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblTenpo = New System.Windows.Forms.Label
        Me.lblTenpo_S = New System.Windows.Forms.Label
        Me.lblTenpo_E = New System.Windows.Forms.Label
        Me.lblDATE_E = New System.Windows.Forms.Label
        Me.lblDATE_S = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblDATE = New System.Windows.Forms.Label
        Me.lblKIKAKU_E = New System.Windows.Forms.Label
        Me.lblKIKAKU_S = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.lblKIKAKU = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        CType(Me.dgvMT2901, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CntFP1
        '
        Me.CntFP1.Location = New System.Drawing.Point(0, 608)
        Me.CntFP1.Name = "CntFP1"
        Me.CntFP1.Size = New System.Drawing.Size(1016, 100)
        Me.CntFP1.TabIndex = 0
        '
        'CntHP1
        '
        Me.CntHP1.Location = New System.Drawing.Point(0, 0)
        Me.CntHP1.Name = "CntHP1"
        Me.CntHP1.Size = New System.Drawing.Size(1012, 100)
        Me.CntHP1.TabIndex = 1
        '
        'dgvMT2901
        '
        Me.dgvMT2901.AllowUserToAddRows = False
        Me.dgvMT2901.AllowUserToDeleteRows = False
        Me.dgvMT2901.AllowUserToResizeColumns = False
        Me.dgvMT2901.AllowUserToResizeRows = False
        Me.dgvMT2901.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMT2901.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvMT2901.ColumnHeadersHeight = 25
        Me.dgvMT2901.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvMT2901.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FLAG, Me.TENPO, Me.TENPONM, Me.CD, Me.NM, Me.STRDATE, Me.ENDDATE, Me.COUNT, Me.KEIHI, Me.MEMO})
        Me.dgvMT2901.Location = New System.Drawing.Point(0, 132)
        Me.dgvMT2901.MultiSelect = False
        Me.dgvMT2901.Name = "dgvMT2901"
        Me.dgvMT2901.RowHeadersVisible = False
        Me.dgvMT2901.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvMT2901.RowTemplate.Height = 21
        Me.dgvMT2901.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvMT2901.Size = New System.Drawing.Size(992, 468)
        Me.dgvMT2901.TabIndex = 2
        '
        'FLAG
        '
        Me.FLAG.DataPropertyName = "FLAG"
        Me.FLAG.HeaderText = "対象*"
        Me.FLAG.Name = "FLAG"
        Me.FLAG.Width = 60
        '
        'TENPO
        '
        Me.TENPO.DataPropertyName = "TENPO"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "#0"
        Me.TENPO.DefaultCellStyle = DataGridViewCellStyle2
        Me.TENPO.HeaderText = "店舗*"
        Me.TENPO.Name = "TENPO"
        Me.TENPO.Width = 50
        '
        'TENPONM
        '
        Me.TENPONM.DataPropertyName = "TENPONM"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.TENPONM.DefaultCellStyle = DataGridViewCellStyle3
        Me.TENPONM.HeaderText = "店舗名称*"
        Me.TENPONM.Name = "TENPONM"
        '
        'CD
        '
        Me.CD.DataPropertyName = "CD"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "#0"
        Me.CD.DefaultCellStyle = DataGridViewCellStyle4
        Me.CD.HeaderText = "企画*"
        Me.CD.Name = "CD"
        Me.CD.Width = 50
        '
        'NM
        '
        Me.NM.DataPropertyName = "NM"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.NM.DefaultCellStyle = DataGridViewCellStyle5
        Me.NM.HeaderText = "企画名称*"
        Me.NM.Name = "NM"
        '
        'STRDATE
        '
        Me.STRDATE.DataPropertyName = "STRDATE"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.Format = "0000/00/00"
        Me.STRDATE.DefaultCellStyle = DataGridViewCellStyle6
        Me.STRDATE.HeaderText = "開始日付*"
        Me.STRDATE.Name = "STRDATE"
        Me.STRDATE.Width = 80
        '
        'ENDDATE
        '
        Me.ENDDATE.DataPropertyName = "ENDDATE"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.Format = "0000/00/00"
        Me.ENDDATE.DefaultCellStyle = DataGridViewCellStyle7
        Me.ENDDATE.HeaderText = "終了日付*"
        Me.ENDDATE.Name = "ENDDATE"
        Me.ENDDATE.Width = 80
        '
        'COUNT
        '
        Me.COUNT.DataPropertyName = "COUNT"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "#,##0"
        Me.COUNT.DefaultCellStyle = DataGridViewCellStyle8
        Me.COUNT.HeaderText = "顧客数*"
        Me.COUNT.Name = "COUNT"
        Me.COUNT.Width = 60
        '
        'KEIHI
        '
        Me.KEIHI.DataPropertyName = "KEIHI"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "#,##0"
        Me.KEIHI.DefaultCellStyle = DataGridViewCellStyle9
        Me.KEIHI.HeaderText = "経費*"
        Me.KEIHI.Name = "KEIHI"
        Me.KEIHI.Width = 60
        '
        'MEMO
        '
        Me.MEMO.DataPropertyName = "MEMO"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.MEMO.DefaultCellStyle = DataGridViewCellStyle10
        Me.MEMO.HeaderText = "備考*"
        Me.MEMO.Name = "MEMO"
        Me.MEMO.Width = 348
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(234, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(20, 18)
        Me.Label1.TabIndex = 144
        Me.Label1.Text = "～"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lblTenpo
        '
        Me.lblTenpo.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblTenpo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTenpo.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTenpo.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTenpo.Location = New System.Drawing.Point(76, 104)
        Me.lblTenpo.Name = "lblTenpo"
        Me.lblTenpo.Size = New System.Drawing.Size(70, 18)
        Me.lblTenpo.TabIndex = 143
        Me.lblTenpo.Text = "店舗*:"
        Me.lblTenpo.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lblTenpo_S
        '
        Me.lblTenpo_S.BackColor = System.Drawing.Color.White
        Me.lblTenpo_S.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTenpo_S.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTenpo_S.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTenpo_S.Location = New System.Drawing.Point(146, 104)
        Me.lblTenpo_S.Name = "lblTenpo_S"
        Me.lblTenpo_S.Size = New System.Drawing.Size(88, 18)
        Me.lblTenpo_S.TabIndex = 149
        Me.lblTenpo_S.Text = "店舗*:"
        Me.lblTenpo_S.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lblTenpo_E
        '
        Me.lblTenpo_E.BackColor = System.Drawing.Color.White
        Me.lblTenpo_E.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTenpo_E.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTenpo_E.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTenpo_E.Location = New System.Drawing.Point(254, 104)
        Me.lblTenpo_E.Name = "lblTenpo_E"
        Me.lblTenpo_E.Size = New System.Drawing.Size(88, 18)
        Me.lblTenpo_E.TabIndex = 150
        Me.lblTenpo_E.Text = "店舗*:"
        Me.lblTenpo_E.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lblDATE_E
        '
        Me.lblDATE_E.BackColor = System.Drawing.Color.White
        Me.lblDATE_E.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDATE_E.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDATE_E.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblDATE_E.Location = New System.Drawing.Point(542, 104)
        Me.lblDATE_E.Name = "lblDATE_E"
        Me.lblDATE_E.Size = New System.Drawing.Size(88, 18)
        Me.lblDATE_E.TabIndex = 154
        Me.lblDATE_E.Text = "店舗*:"
        Me.lblDATE_E.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lblDATE_S
        '
        Me.lblDATE_S.BackColor = System.Drawing.Color.White
        Me.lblDATE_S.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDATE_S.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDATE_S.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblDATE_S.Location = New System.Drawing.Point(434, 104)
        Me.lblDATE_S.Name = "lblDATE_S"
        Me.lblDATE_S.Size = New System.Drawing.Size(88, 18)
        Me.lblDATE_S.TabIndex = 153
        Me.lblDATE_S.Text = "店舗*:"
        Me.lblDATE_S.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(522, 104)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(20, 18)
        Me.Label7.TabIndex = 152
        Me.Label7.Text = "～"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lblDATE
        '
        Me.lblDATE.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblDATE.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDATE.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDATE.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblDATE.Location = New System.Drawing.Point(364, 104)
        Me.lblDATE.Name = "lblDATE"
        Me.lblDATE.Size = New System.Drawing.Size(70, 18)
        Me.lblDATE.TabIndex = 151
        Me.lblDATE.Text = "店舗*:"
        Me.lblDATE.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lblKIKAKU_E
        '
        Me.lblKIKAKU_E.BackColor = System.Drawing.Color.White
        Me.lblKIKAKU_E.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblKIKAKU_E.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKIKAKU_E.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblKIKAKU_E.Location = New System.Drawing.Point(832, 104)
        Me.lblKIKAKU_E.Name = "lblKIKAKU_E"
        Me.lblKIKAKU_E.Size = New System.Drawing.Size(88, 18)
        Me.lblKIKAKU_E.TabIndex = 158
        Me.lblKIKAKU_E.Text = "店舗*:"
        Me.lblKIKAKU_E.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lblKIKAKU_S
        '
        Me.lblKIKAKU_S.BackColor = System.Drawing.Color.White
        Me.lblKIKAKU_S.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblKIKAKU_S.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKIKAKU_S.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblKIKAKU_S.Location = New System.Drawing.Point(724, 104)
        Me.lblKIKAKU_S.Name = "lblKIKAKU_S"
        Me.lblKIKAKU_S.Size = New System.Drawing.Size(88, 18)
        Me.lblKIKAKU_S.TabIndex = 157
        Me.lblKIKAKU_S.Text = "店舗*:"
        Me.lblKIKAKU_S.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label11
        '
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(812, 104)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(20, 18)
        Me.Label11.TabIndex = 156
        Me.Label11.Text = "～"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblKIKAKU
        '
        Me.lblKIKAKU.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblKIKAKU.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblKIKAKU.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKIKAKU.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblKIKAKU.Location = New System.Drawing.Point(652, 104)
        Me.lblKIKAKU.Name = "lblKIKAKU"
        Me.lblKIKAKU.Size = New System.Drawing.Size(70, 18)
        Me.lblKIKAKU.TabIndex = 155
        Me.lblKIKAKU.Text = "店舗*:"
        Me.lblKIKAKU.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label2.Location = New System.Drawing.Point(4, 104)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 18)
        Me.Label2.TabIndex = 159
        Me.Label2.Text = "店舗*:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'FrmMT2901_抽出表示
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1013, 708)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblKIKAKU_E)
        Me.Controls.Add(Me.lblKIKAKU_S)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.lblKIKAKU)
        Me.Controls.Add(Me.lblDATE_E)
        Me.Controls.Add(Me.lblDATE_S)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblDATE)
        Me.Controls.Add(Me.lblTenpo_E)
        Me.Controls.Add(Me.lblTenpo_S)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblTenpo)
        Me.Controls.Add(Me.dgvMT2901)
        Me.Controls.Add(Me.CntHP1)
        Me.Controls.Add(Me.CntFP1)
        Me.KeyPreview = True
        Me.Name = "FrmMT2901_抽出表示"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FrmMT2901_抽出表示"
        CType(Me.dgvMT2901, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CntFP1 As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents CntHP1 As cntHaedPanel.cntHeadPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTenpo As System.Windows.Forms.Label
    Friend WithEvents lblTenpo_S As System.Windows.Forms.Label
    Public WithEvents lblTenpo_E As System.Windows.Forms.Label
    Public WithEvents lblDATE_E As System.Windows.Forms.Label
    Public WithEvents lblDATE_S As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents lblDATE As System.Windows.Forms.Label
    Public WithEvents lblKIKAKU_E As System.Windows.Forms.Label
    Public WithEvents lblKIKAKU_S As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents lblKIKAKU As System.Windows.Forms.Label
    Public WithEvents dgvMT2901 As System.Windows.Forms.DataGridView
    Friend WithEvents FLAG As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TENPO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TENPONM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents STRDATE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ENDDATE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COUNT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents KEIHI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MEMO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
