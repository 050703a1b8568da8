<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSet
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSet))
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnDrawKod = New System.Windows.Forms.Button()
        Me.btnOpenFile = New System.Windows.Forms.Button()
        Me.btnStartKod = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.tbSpeedFirst = New System.Windows.Forms.TextBox()
        Me.tbSpeedFinal = New System.Windows.Forms.TextBox()
        Me.tbSpeedFast = New System.Windows.Forms.TextBox()
        Me.tbSpeedBtw = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.tbFileDWG = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.tbOffsetX = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.tbPrecision = New System.Windows.Forms.TextBox()
        Me.tbSafetyDist = New System.Windows.Forms.TextBox()
        Me.tbQntLayer = New System.Windows.Forms.TextBox()
        Me.tbLayerFirst = New System.Windows.Forms.TextBox()
        Me.tbLayerFinal = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.tbBaseX = New System.Windows.Forms.TextBox()
        Me.tbBaseZ = New System.Windows.Forms.TextBox()
        Me.tbBaseY = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbRezOne = New System.Windows.Forms.TextBox()
        Me.tbRezRadius = New System.Windows.Forms.TextBox()
        Me.tbRezBetween = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.btnFAQ = New System.Windows.Forms.Button()
        Me.picBox = New System.Windows.Forms.PictureBox()
        Me.btnSetSave = New System.Windows.Forms.Button()
        Me.btnNewVer = New System.Windows.Forms.Button()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label12.Location = New System.Drawing.Point(251, 29)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(23, 16)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "мм"
        '
        'btnDrawKod
        '
        Me.btnDrawKod.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnDrawKod.Location = New System.Drawing.Point(597, 250)
        Me.btnDrawKod.Name = "btnDrawKod"
        Me.btnDrawKod.Size = New System.Drawing.Size(160, 32)
        Me.btnDrawKod.TabIndex = 18
        Me.btnDrawKod.Text = "Просмотр"
        Me.btnDrawKod.UseVisualStyleBackColor = True
        '
        'btnOpenFile
        '
        Me.btnOpenFile.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnOpenFile.Location = New System.Drawing.Point(644, 11)
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.Size = New System.Drawing.Size(84, 24)
        Me.btnOpenFile.TabIndex = 15
        Me.btnOpenFile.Text = "Выбрать"
        Me.btnOpenFile.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnOpenFile.UseVisualStyleBackColor = True
        '
        'btnStartKod
        '
        Me.btnStartKod.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnStartKod.Location = New System.Drawing.Point(597, 80)
        Me.btnStartKod.Name = "btnStartKod"
        Me.btnStartKod.Size = New System.Drawing.Size(160, 32)
        Me.btnStartKod.TabIndex = 14
        Me.btnStartKod.Text = "Создать G-код"
        Me.btnStartKod.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.tbSpeedFirst)
        Me.GroupBox4.Controls.Add(Me.tbSpeedFinal)
        Me.GroupBox4.Controls.Add(Me.tbSpeedFast)
        Me.GroupBox4.Controls.Add(Me.tbSpeedBtw)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Controls.Add(Me.Label19)
        Me.GroupBox4.Controls.Add(Me.Label20)
        Me.GroupBox4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(12, 193)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(270, 145)
        Me.GroupBox4.TabIndex = 13
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Режимы подачи"
        '
        'tbSpeedFirst
        '
        Me.tbSpeedFirst.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbSpeedFirst.Location = New System.Drawing.Point(210, 26)
        Me.tbSpeedFirst.Name = "tbSpeedFirst"
        Me.tbSpeedFirst.Size = New System.Drawing.Size(46, 23)
        Me.tbSpeedFirst.TabIndex = 1
        Me.tbSpeedFirst.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbSpeedFinal
        '
        Me.tbSpeedFinal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbSpeedFinal.Location = New System.Drawing.Point(210, 54)
        Me.tbSpeedFinal.Name = "tbSpeedFinal"
        Me.tbSpeedFinal.Size = New System.Drawing.Size(46, 23)
        Me.tbSpeedFinal.TabIndex = 2
        Me.tbSpeedFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbSpeedFast
        '
        Me.tbSpeedFast.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbSpeedFast.Location = New System.Drawing.Point(210, 110)
        Me.tbSpeedFast.Name = "tbSpeedFast"
        Me.tbSpeedFast.Size = New System.Drawing.Size(46, 23)
        Me.tbSpeedFast.TabIndex = 11
        Me.tbSpeedFast.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbSpeedBtw
        '
        Me.tbSpeedBtw.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbSpeedBtw.Location = New System.Drawing.Point(210, 82)
        Me.tbSpeedBtw.Name = "tbSpeedBtw"
        Me.tbSpeedBtw.Size = New System.Drawing.Size(46, 23)
        Me.tbSpeedBtw.TabIndex = 4
        Me.tbSpeedBtw.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label17.Location = New System.Drawing.Point(34, 29)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(172, 16)
        Me.Label17.TabIndex = 5
        Me.Label17.Text = "Подача на первом проходе:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label18.Location = New System.Drawing.Point(22, 57)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(184, 16)
        Me.Label18.TabIndex = 9
        Me.Label18.Text = "Подача на чистовом проходе:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label19.Location = New System.Drawing.Point(9, 85)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(197, 16)
        Me.Label19.TabIndex = 8
        Me.Label19.Text = "Подача на остальных проходах:"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label20.Location = New System.Drawing.Point(40, 113)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(166, 16)
        Me.Label20.TabIndex = 10
        Me.Label20.Text = "Ускоренное перемещение:"
        '
        'tbFileDWG
        '
        Me.tbFileDWG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbFileDWG.Location = New System.Drawing.Point(113, 12)
        Me.tbFileDWG.Name = "tbFileDWG"
        Me.tbFileDWG.Size = New System.Drawing.Size(525, 23)
        Me.tbFileDWG.TabIndex = 12
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label28)
        Me.GroupBox3.Controls.Add(Me.tbOffsetX)
        Me.GroupBox3.Controls.Add(Me.Label29)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.tbPrecision)
        Me.GroupBox3.Controls.Add(Me.tbSafetyDist)
        Me.GroupBox3.Controls.Add(Me.tbQntLayer)
        Me.GroupBox3.Controls.Add(Me.tbLayerFirst)
        Me.GroupBox3.Controls.Add(Me.tbLayerFinal)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label26)
        Me.GroupBox3.Controls.Add(Me.Label25)
        Me.GroupBox3.Controls.Add(Me.Label24)
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.tbBaseX)
        Me.GroupBox3.Controls.Add(Me.tbBaseZ)
        Me.GroupBox3.Controls.Add(Me.tbBaseY)
        Me.GroupBox3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(293, 54)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(285, 284)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Настройки"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label28.Location = New System.Drawing.Point(251, 141)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(23, 16)
        Me.Label28.TabIndex = 26
        Me.Label28.Text = "мм"
        '
        'tbOffsetX
        '
        Me.tbOffsetX.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbOffsetX.Location = New System.Drawing.Point(208, 138)
        Me.tbOffsetX.Name = "tbOffsetX"
        Me.tbOffsetX.Size = New System.Drawing.Size(40, 23)
        Me.tbOffsetX.TabIndex = 28
        Me.tbOffsetX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label29.Location = New System.Drawing.Point(122, 141)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(82, 16)
        Me.Label29.TabIndex = 27
        Me.Label29.Text = "Отступ по X:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label15.Location = New System.Drawing.Point(251, 113)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(23, 16)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "мм"
        '
        'tbPrecision
        '
        Me.tbPrecision.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbPrecision.Location = New System.Drawing.Point(208, 26)
        Me.tbPrecision.Name = "tbPrecision"
        Me.tbPrecision.Size = New System.Drawing.Size(40, 23)
        Me.tbPrecision.TabIndex = 5
        Me.tbPrecision.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbSafetyDist
        '
        Me.tbSafetyDist.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbSafetyDist.Location = New System.Drawing.Point(208, 166)
        Me.tbSafetyDist.Name = "tbSafetyDist"
        Me.tbSafetyDist.Size = New System.Drawing.Size(40, 23)
        Me.tbSafetyDist.TabIndex = 17
        Me.tbSafetyDist.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbQntLayer
        '
        Me.tbQntLayer.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbQntLayer.Location = New System.Drawing.Point(208, 54)
        Me.tbQntLayer.Name = "tbQntLayer"
        Me.tbQntLayer.Size = New System.Drawing.Size(40, 23)
        Me.tbQntLayer.TabIndex = 1
        Me.tbQntLayer.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbLayerFirst
        '
        Me.tbLayerFirst.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbLayerFirst.Location = New System.Drawing.Point(208, 82)
        Me.tbLayerFirst.Name = "tbLayerFirst"
        Me.tbLayerFirst.Size = New System.Drawing.Size(40, 23)
        Me.tbLayerFirst.TabIndex = 7
        Me.tbLayerFirst.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbLayerFinal
        '
        Me.tbLayerFinal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbLayerFinal.Location = New System.Drawing.Point(208, 110)
        Me.tbLayerFinal.Name = "tbLayerFinal"
        Me.tbLayerFinal.Size = New System.Drawing.Size(40, 23)
        Me.tbLayerFinal.TabIndex = 11
        Me.tbLayerFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label7.Location = New System.Drawing.Point(15, 29)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(189, 16)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Точность расчёта траектории:"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label26.Location = New System.Drawing.Point(251, 253)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(23, 16)
        Me.Label26.TabIndex = 24
        Me.Label26.Text = "мм"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label25.Location = New System.Drawing.Point(251, 225)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(23, 16)
        Me.Label25.TabIndex = 23
        Me.Label25.Text = "мм"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label24.Location = New System.Drawing.Point(251, 197)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(23, 16)
        Me.Label24.TabIndex = 22
        Me.Label24.Text = "мм"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label23.Location = New System.Drawing.Point(135, 253)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(69, 16)
        Me.Label23.TabIndex = 21
        Me.Label23.Text = "База по Z:"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label22.Location = New System.Drawing.Point(135, 225)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(69, 16)
        Me.Label22.TabIndex = 20
        Me.Label22.Text = "База по Y:"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label21.Location = New System.Drawing.Point(134, 197)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(70, 16)
        Me.Label21.TabIndex = 16
        Me.Label21.Text = "База по X:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label16.Location = New System.Drawing.Point(251, 169)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(23, 16)
        Me.Label16.TabIndex = 15
        Me.Label16.Text = "мм"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label8.Location = New System.Drawing.Point(65, 57)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(139, 16)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Количество проходов:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label9.Location = New System.Drawing.Point(35, 85)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(169, 16)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "Толщина первого прохода:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label14.Location = New System.Drawing.Point(251, 85)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(19, 16)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "%"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label13.Location = New System.Drawing.Point(251, 57)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(23, 16)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "шт"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label11.Location = New System.Drawing.Point(58, 169)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(146, 16)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "Безопасная дистанция:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label10.Location = New System.Drawing.Point(36, 113)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(168, 16)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "Толщина чистового съёма:"
        '
        'tbBaseX
        '
        Me.tbBaseX.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbBaseX.Location = New System.Drawing.Point(208, 194)
        Me.tbBaseX.Name = "tbBaseX"
        Me.tbBaseX.Size = New System.Drawing.Size(40, 23)
        Me.tbBaseX.TabIndex = 18
        Me.tbBaseX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbBaseZ
        '
        Me.tbBaseZ.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbBaseZ.Location = New System.Drawing.Point(208, 250)
        Me.tbBaseZ.Name = "tbBaseZ"
        Me.tbBaseZ.Size = New System.Drawing.Size(40, 23)
        Me.tbBaseZ.TabIndex = 25
        Me.tbBaseZ.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbBaseY
        '
        Me.tbBaseY.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbBaseY.Location = New System.Drawing.Point(208, 222)
        Me.tbBaseY.Name = "tbBaseY"
        Me.tbBaseY.Size = New System.Drawing.Size(40, 23)
        Me.tbBaseY.TabIndex = 19
        Me.tbBaseY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.tbRezOne)
        Me.GroupBox2.Controls.Add(Me.tbRezRadius)
        Me.GroupBox2.Controls.Add(Me.tbRezBetween)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 54)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(270, 107)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Оборудование"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(174, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Расстояние между резцами:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbRezOne
        '
        Me.tbRezOne.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbRezOne.Location = New System.Drawing.Point(191, 75)
        Me.tbRezOne.Name = "tbRezOne"
        Me.tbRezOne.Size = New System.Drawing.Size(40, 23)
        Me.tbRezOne.TabIndex = 4
        Me.tbRezOne.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbRezRadius
        '
        Me.tbRezRadius.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbRezRadius.Location = New System.Drawing.Point(191, 19)
        Me.tbRezRadius.Name = "tbRezRadius"
        Me.tbRezRadius.Size = New System.Drawing.Size(40, 23)
        Me.tbRezRadius.TabIndex = 2
        Me.tbRezRadius.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbRezBetween
        '
        Me.tbRezBetween.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbRezBetween.Location = New System.Drawing.Point(191, 47)
        Me.tbRezBetween.Name = "tbRezBetween"
        Me.tbRezBetween.Size = New System.Drawing.Size(40, 23)
        Me.tbRezBetween.TabIndex = 3
        Me.tbRezBetween.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label1.Location = New System.Drawing.Point(97, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Радиус резца:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label3.Location = New System.Drawing.Point(44, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(143, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Съём головного резца:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label4.Location = New System.Drawing.Point(234, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(23, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "мм"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label5.Location = New System.Drawing.Point(234, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(23, 16)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "мм"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label6.Location = New System.Drawing.Point(234, 77)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(19, 16)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "%"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label27.Location = New System.Drawing.Point(14, 15)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(98, 16)
        Me.Label27.TabIndex = 19
        Me.Label27.Text = "Файл чертежа:"
        '
        'btnFAQ
        '
        Me.btnFAQ.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnFAQ.Location = New System.Drawing.Point(597, 118)
        Me.btnFAQ.Name = "btnFAQ"
        Me.btnFAQ.Size = New System.Drawing.Size(160, 32)
        Me.btnFAQ.TabIndex = 20
        Me.btnFAQ.Text = "Справка"
        Me.btnFAQ.UseVisualStyleBackColor = True
        '
        'picBox
        '
        Me.picBox.BackColor = System.Drawing.Color.White
        Me.picBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picBox.Location = New System.Drawing.Point(12, 344)
        Me.picBox.Name = "picBox"
        Me.picBox.Size = New System.Drawing.Size(760, 400)
        Me.picBox.TabIndex = 21
        Me.picBox.TabStop = False
        '
        'btnSetSave
        '
        Me.btnSetSave.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnSetSave.Location = New System.Drawing.Point(597, 156)
        Me.btnSetSave.Name = "btnSetSave"
        Me.btnSetSave.Size = New System.Drawing.Size(160, 32)
        Me.btnSetSave.TabIndex = 22
        Me.btnSetSave.Text = "Сохранить настройки"
        Me.btnSetSave.UseVisualStyleBackColor = True
        '
        'btnNewVer
        '
        Me.btnNewVer.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnNewVer.Location = New System.Drawing.Point(597, 194)
        Me.btnNewVer.Name = "btnNewVer"
        Me.btnNewVer.Size = New System.Drawing.Size(160, 32)
        Me.btnNewVer.TabIndex = 25
        Me.btnNewVer.Text = "Новая версия?"
        Me.btnNewVer.UseVisualStyleBackColor = True
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.Green
        Me.Label30.Location = New System.Drawing.Point(613, 286)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(85, 16)
        Me.Label30.TabIndex = 23
        Me.Label30.Text = "Y траектория"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label31.ForeColor = System.Drawing.Color.Red
        Me.Label31.Location = New System.Drawing.Point(613, 307)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(85, 16)
        Me.Label31.TabIndex = 24
        Me.Label31.Text = "Z траектория"
        '
        'FormSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 761)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.btnNewVer)
        Me.Controls.Add(Me.btnSetSave)
        Me.Controls.Add(Me.picBox)
        Me.Controls.Add(Me.btnFAQ)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.btnDrawKod)
        Me.Controls.Add(Me.btnOpenFile)
        Me.Controls.Add(Me.btnStartKod)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.tbFileDWG)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormSet"
        Me.Text = "cncCAM"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents btnDrawKod As Button
    Friend WithEvents btnOpenFile As Button
    Friend WithEvents btnStartKod As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents tbFileDWG As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents tbRezOne As TextBox
    Friend WithEvents tbRezRadius As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents tbRezBetween As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents tbLayerFirst As TextBox
    Friend WithEvents tbQntLayer As TextBox
    Friend WithEvents tbPrecision As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents tbLayerFinal As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents tbSafetyDist As TextBox
    Friend WithEvents tbBaseX As TextBox
    Friend WithEvents tbBaseY As TextBox
    Friend WithEvents Label22 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents tbBaseZ As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents tbSpeedFirst As TextBox
    Friend WithEvents tbSpeedFinal As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents tbSpeedBtw As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents Label28 As Label
    Friend WithEvents tbOffsetX As TextBox
    Friend WithEvents Label29 As Label
    Friend WithEvents btnFAQ As Button
    Friend WithEvents picBox As PictureBox
    Friend WithEvents btnSetSave As Button
    Friend WithEvents btnNewVer As Button
    Friend WithEvents tbSpeedFast As TextBox
    Friend WithEvents Label30 As Label
    Friend WithEvents Label31 As Label
End Class
