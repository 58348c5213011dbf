<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Menu
    Inherits MilaLia.Gizmox.UserControlBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.mainTab = New Gizmox.WebGUI.Forms.TabControl()
        Me.tabConfigEnderecos = New Gizmox.WebGUI.Forms.TabPage()
        Me.DGEnderecos = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtApp = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtURL = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtDisponivel = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.btGuardar = New Gizmox.WebGUI.Forms.Button()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel()
        Me.Panel2 = New Gizmox.WebGUI.Forms.Panel()
        CType(Me.mainTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainTab.SuspendLayout()
        Me.tabConfigEnderecos.SuspendLayout()
        CType(Me.DGEnderecos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainTab
        '
        Me.mainTab.Controls.Add(Me.tabConfigEnderecos)
        Me.mainTab.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.mainTab.Location = New System.Drawing.Point(0, 41)
        Me.mainTab.Margin = New Gizmox.WebGUI.Forms.Padding(0, 10, 0, 0)
        Me.mainTab.Name = "mainTab"
        Me.mainTab.SelectedIndex = 0
        Me.mainTab.Size = New System.Drawing.Size(777, 240)
        Me.mainTab.TabIndex = 2
        '
        'tabConfigEnderecos
        '
        Me.tabConfigEnderecos.Controls.Add(Me.DGEnderecos)
        Me.tabConfigEnderecos.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.tabConfigEnderecos.Location = New System.Drawing.Point(4, 22)
        Me.tabConfigEnderecos.Name = "tabConfigEnderecos"
        Me.tabConfigEnderecos.Size = New System.Drawing.Size(769, 214)
        Me.tabConfigEnderecos.TabIndex = 0
        Me.tabConfigEnderecos.Text = "Configuração de endereços"
        '
        'DGEnderecos
        '
        Me.DGEnderecos.AllowDrag = False
        Me.DGEnderecos.AllowDragTargetsPropagation = False
        Me.DGEnderecos.AllowUserToAddRows = False
        Me.DGEnderecos.AllowUserToDeleteRows = False
        Me.DGEnderecos.AllowUserToResizeColumns = False
        Me.DGEnderecos.AllowUserToResizeRows = False
        Me.DGEnderecos.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtApp, Me.dgtDisponivel, Me.dgtURL})
        Me.DGEnderecos.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.DGEnderecos.Location = New System.Drawing.Point(3, 3)
        Me.DGEnderecos.Name = "DGEnderecos"
        Me.DGEnderecos.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.DGEnderecos.Size = New System.Drawing.Size(769, 214)
        Me.DGEnderecos.TabIndex = 0
        '
        'dgtApp
        '
        Me.dgtApp.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgtApp.HeaderText = "Aplicação"
        Me.dgtApp.Name = "dgtApp"
        Me.dgtApp.ReadOnly = True
        Me.dgtApp.Width = 200
        '
        'dgtURL
        '
        Me.dgtURL.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtURL.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgtURL.HeaderText = "URL"
        Me.dgtURL.Name = "dgtURL"
        '
        'dgtDisponivel
        '
        DataGridViewCellStyle3.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.NullValue = False
        Me.dgtDisponivel.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgtDisponivel.HeaderText = "Disponivel"
        Me.dgtDisponivel.Name = "dgtDisponivel"
        Me.dgtDisponivel.Width = 70
        '
        'btGuardar
        '
        Me.btGuardar.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btGuardar.BackColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.btGuardar.CustomStyle = "F"
        Me.btGuardar.CustomTemplate = "btGuardarText"
        Me.btGuardar.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.btGuardar.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btGuardar.ForeColor = System.Drawing.Color.White
        Me.btGuardar.Location = New System.Drawing.Point(668, 3)
        Me.btGuardar.Name = "btGuardar"
        Me.btGuardar.Size = New System.Drawing.Size(100, 23)
        Me.btGuardar.TabIndex = 3
        Me.btGuardar.Text = "Guardar"
        '
        'Label1
        '
        Me.Label1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New Gizmox.WebGUI.Forms.Padding(0, 0, 0, 5)
        Me.Label1.Size = New System.Drawing.Size(777, 40)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Configurar ligações automáticas"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 40)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(777, 1)
        Me.Panel1.TabIndex = 5
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btGuardar)
        Me.Panel2.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 281)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(777, 28)
        Me.Panel2.TabIndex = 6
        '
        'Menu
        '
        Me.Controls.Add(Me.mainTab)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.Size = New System.Drawing.Size(777, 309)
        CType(Me.mainTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainTab.ResumeLayout(False)
        Me.tabConfigEnderecos.ResumeLayout(False)
        CType(Me.DGEnderecos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub


    Friend WithEvents mainTab As Gizmox.WebGUI.Forms.TabControl
    Friend WithEvents tabConfigEnderecos As Gizmox.WebGUI.Forms.TabPage
    Friend WithEvents DGEnderecos As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtApp As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtURL As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btGuardar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Panel1 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents dgtDisponivel As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Panel2 As Gizmox.WebGUI.Forms.Panel

End Class
