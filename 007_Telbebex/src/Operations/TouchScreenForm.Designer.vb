Namespace Operations
Partial Class TouchScreenForm
    Inherits Telbebex.Operations.OperationsForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
            If m_sale IsNot Nothing Then
                m_sale.Dispose()
            End If
            If myTableStyle IsNot Nothing Then
                myTableStyle.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlTouchScreen As Telbebex.Controls.MIPanel
    Friend WithEvents lblTSTotal As System.Windows.Forms.Label
    Friend WithEvents btnSpecialFinish As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet26 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet25 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet24 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet23 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet15 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet14 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet13 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet12 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet4 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet3 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet2 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet1 As Telbebex.Controls.MIButton
    Friend WithEvents btnSpecialReturn As Telbebex.Controls.MIButton
    Friend WithEvents btnChangeUser As Telbebex.Controls.MIButton
    Friend WithEvents btnLanguage As Telbebex.Controls.MIButton
    Friend WithEvents btnSpecialDelete As Telbebex.Controls.MIButton
    Friend WithEvents btnSpecialClear As Telbebex.Controls.MIButton
    Friend WithEvents btnSpecialArrowRight As Telbebex.Controls.MIButton
    Friend WithEvents btnSpecialArrowDown As Telbebex.Controls.MIButton
    Friend WithEvents btnSpecialArrowLeft As Telbebex.Controls.MIButton
    Friend WithEvents btnSpecialArrowUP As Telbebex.Controls.MIButton
    Friend WithEvents btnSpecialEnter As Telbebex.Controls.MIButton
    Friend WithEvents btnSpecialSpace As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet32 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet31 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet30 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet29 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet28 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet27 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet22 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet21 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet20 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet19 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet18 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet17 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet16 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet11 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet10 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet9 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet8 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet7 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet6 As Telbebex.Controls.MIButton
    Friend WithEvents btnAlphabet5 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit00 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit0 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigitDot As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit9 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit8 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit7 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit6 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit5 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit4 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit3 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit2 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit1 As Telbebex.Controls.MIButton
    Friend WithEvents lblPartnerCaption As Telbebex.Controls.MIButton
    Friend WithEvents lblObjectCaption As Telbebex.Controls.MIButton
    Friend WithEvents btnNote2 As Telbebex.Controls.MIButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TouchScreenForm))
        Me.pnlTouchScreen = New Telbebex.Controls.MIPanel
        Me.btnSpecialFinish = New Telbebex.Controls.MIButton
        Me.btnAlphabet26 = New Telbebex.Controls.MIButton
        Me.btnAlphabet25 = New Telbebex.Controls.MIButton
        Me.btnAlphabet24 = New Telbebex.Controls.MIButton
        Me.btnAlphabet23 = New Telbebex.Controls.MIButton
        Me.btnAlphabet15 = New Telbebex.Controls.MIButton
        Me.btnAlphabet14 = New Telbebex.Controls.MIButton
        Me.btnAlphabet13 = New Telbebex.Controls.MIButton
        Me.btnAlphabet12 = New Telbebex.Controls.MIButton
        Me.btnAlphabet4 = New Telbebex.Controls.MIButton
        Me.btnAlphabet3 = New Telbebex.Controls.MIButton
        Me.btnAlphabet2 = New Telbebex.Controls.MIButton
        Me.btnAlphabet1 = New Telbebex.Controls.MIButton
        Me.btnSpecialReturn = New Telbebex.Controls.MIButton
        Me.btnChangeUser = New Telbebex.Controls.MIButton
        Me.btnLanguage = New Telbebex.Controls.MIButton
        Me.btnSpecialDelete = New Telbebex.Controls.MIButton
        Me.btnSpecialClear = New Telbebex.Controls.MIButton
        Me.btnSpecialArrowRight = New Telbebex.Controls.MIButton
        Me.btnSpecialArrowDown = New Telbebex.Controls.MIButton
        Me.btnSpecialArrowLeft = New Telbebex.Controls.MIButton
        Me.btnSpecialArrowUP = New Telbebex.Controls.MIButton
        Me.btnSpecialEnter = New Telbebex.Controls.MIButton
        Me.btnSpecialSpace = New Telbebex.Controls.MIButton
        Me.btnAlphabet32 = New Telbebex.Controls.MIButton
        Me.btnAlphabet31 = New Telbebex.Controls.MIButton
        Me.btnAlphabet30 = New Telbebex.Controls.MIButton
        Me.btnAlphabet29 = New Telbebex.Controls.MIButton
        Me.btnAlphabet28 = New Telbebex.Controls.MIButton
        Me.btnAlphabet27 = New Telbebex.Controls.MIButton
        Me.btnAlphabet22 = New Telbebex.Controls.MIButton
        Me.btnAlphabet21 = New Telbebex.Controls.MIButton
        Me.btnAlphabet20 = New Telbebex.Controls.MIButton
        Me.btnAlphabet19 = New Telbebex.Controls.MIButton
        Me.btnAlphabet18 = New Telbebex.Controls.MIButton
        Me.btnAlphabet17 = New Telbebex.Controls.MIButton
        Me.btnAlphabet16 = New Telbebex.Controls.MIButton
        Me.btnAlphabet11 = New Telbebex.Controls.MIButton
        Me.btnAlphabet10 = New Telbebex.Controls.MIButton
        Me.btnAlphabet9 = New Telbebex.Controls.MIButton
        Me.btnAlphabet8 = New Telbebex.Controls.MIButton
        Me.btnAlphabet7 = New Telbebex.Controls.MIButton
        Me.btnAlphabet6 = New Telbebex.Controls.MIButton
        Me.btnAlphabet5 = New Telbebex.Controls.MIButton
        Me.btnDigit00 = New Telbebex.Controls.MIButton
        Me.btnDigit0 = New Telbebex.Controls.MIButton
        Me.btnDigitDot = New Telbebex.Controls.MIButton
        Me.btnDigit9 = New Telbebex.Controls.MIButton
        Me.btnDigit8 = New Telbebex.Controls.MIButton
        Me.btnDigit7 = New Telbebex.Controls.MIButton
        Me.btnDigit6 = New Telbebex.Controls.MIButton
        Me.btnDigit5 = New Telbebex.Controls.MIButton
        Me.btnDigit4 = New Telbebex.Controls.MIButton
        Me.btnDigit3 = New Telbebex.Controls.MIButton
        Me.btnDigit2 = New Telbebex.Controls.MIButton
        Me.btnDigit1 = New Telbebex.Controls.MIButton
        Me.lblTSTotal = New System.Windows.Forms.Label
        Me.lblPartnerCaption = New Telbebex.Controls.MIButton
        Me.lblObjectCaption = New Telbebex.Controls.MIButton
        Me.btnNote2 = New Telbebex.Controls.MIButton
        Me.pnlTouchScreen.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbPartner
        '
        Me.tbPartner.Visible = False
        '
        'tbObject
        '
        Me.tbObject.Visible = False
        '
        'lblPartner
        '
        Me.lblPartner.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.lblPartner.Visible = False
        '
        'pnlTouchScreen
        '
        Me.pnlTouchScreen.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTouchScreen.Controls.Add(Me.btnNote2)
        Me.pnlTouchScreen.Controls.Add(Me.btnSpecialFinish)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet26)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet25)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet24)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet23)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet15)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet14)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet13)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet12)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet4)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet3)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet2)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet1)
        Me.pnlTouchScreen.Controls.Add(Me.btnSpecialReturn)
        Me.pnlTouchScreen.Controls.Add(Me.btnChangeUser)
        Me.pnlTouchScreen.Controls.Add(Me.btnLanguage)
        Me.pnlTouchScreen.Controls.Add(Me.btnSpecialDelete)
        Me.pnlTouchScreen.Controls.Add(Me.btnSpecialClear)
        Me.pnlTouchScreen.Controls.Add(Me.btnSpecialArrowRight)
        Me.pnlTouchScreen.Controls.Add(Me.btnSpecialArrowDown)
        Me.pnlTouchScreen.Controls.Add(Me.btnSpecialArrowLeft)
        Me.pnlTouchScreen.Controls.Add(Me.btnSpecialArrowUP)
        Me.pnlTouchScreen.Controls.Add(Me.btnSpecialEnter)
        Me.pnlTouchScreen.Controls.Add(Me.btnSpecialSpace)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet32)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet31)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet30)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet29)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet28)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet27)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet22)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet21)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet20)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet19)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet18)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet17)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet16)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet11)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet10)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet9)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet8)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet7)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet6)
        Me.pnlTouchScreen.Controls.Add(Me.btnAlphabet5)
        Me.pnlTouchScreen.Controls.Add(Me.btnDigit00)
        Me.pnlTouchScreen.Controls.Add(Me.btnDigit0)
        Me.pnlTouchScreen.Controls.Add(Me.btnDigitDot)
        Me.pnlTouchScreen.Controls.Add(Me.btnDigit9)
        Me.pnlTouchScreen.Controls.Add(Me.btnDigit8)
        Me.pnlTouchScreen.Controls.Add(Me.btnDigit7)
        Me.pnlTouchScreen.Controls.Add(Me.btnDigit6)
        Me.pnlTouchScreen.Controls.Add(Me.btnDigit5)
        Me.pnlTouchScreen.Controls.Add(Me.btnDigit4)
        Me.pnlTouchScreen.Controls.Add(Me.btnDigit3)
        Me.pnlTouchScreen.Controls.Add(Me.btnDigit2)
        Me.pnlTouchScreen.Controls.Add(Me.btnDigit1)
        Me.pnlTouchScreen.Controls.Add(Me.lblTSTotal)
        Me.pnlTouchScreen.Controls.Add(Me.lblPartnerCaption)
        Me.pnlTouchScreen.Controls.Add(Me.lblObjectCaption)
        Me.pnlTouchScreen.Location = New System.Drawing.Point(0, 0)
        Me.pnlTouchScreen.Name = "pnlTouchScreen"
        Me.pnlTouchScreen.Size = New System.Drawing.Size(1024, 260)
        Me.pnlTouchScreen.TabIndex = 59
        Me.pnlTouchScreen.Visible = False
        '
        'btnSpecialFinish
        '
        Me.btnSpecialFinish.BackColor = System.Drawing.SystemColors.Control
        Me.btnSpecialFinish.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSpecialFinish.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnSpecialFinish.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSpecialFinish.IsComboButton = False
        Me.btnSpecialFinish.Location = New System.Drawing.Point(6, 210)
        Me.btnSpecialFinish.Name = "btnSpecialFinish"
        Me.btnSpecialFinish.Size = New System.Drawing.Size(120, 44)
        Me.btnSpecialFinish.TabIndex = 111
        Me.btnSpecialFinish.Text = "FINISH"
        Me.btnSpecialFinish.UseVisualStyleBackColor = False
        '
        'btnAlphabet26
        '
        Me.btnAlphabet26.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet26.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet26.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet26.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet26.IsComboButton = False
        Me.btnAlphabet26.Location = New System.Drawing.Point(177, 118)
        Me.btnAlphabet26.Name = "btnAlphabet26"
        Me.btnAlphabet26.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet26.TabIndex = 110
        Me.btnAlphabet26.Tag = "Щ|Z"
        Me.btnAlphabet26.UseVisualStyleBackColor = False
        '
        'btnAlphabet25
        '
        Me.btnAlphabet25.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet25.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet25.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet25.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet25.IsComboButton = False
        Me.btnAlphabet25.Location = New System.Drawing.Point(120, 118)
        Me.btnAlphabet25.Name = "btnAlphabet25"
        Me.btnAlphabet25.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet25.TabIndex = 109
        Me.btnAlphabet25.Tag = "Ш|Y"
        Me.btnAlphabet25.UseVisualStyleBackColor = False
        '
        'btnAlphabet24
        '
        Me.btnAlphabet24.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet24.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet24.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet24.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet24.IsComboButton = False
        Me.btnAlphabet24.Location = New System.Drawing.Point(63, 118)
        Me.btnAlphabet24.Name = "btnAlphabet24"
        Me.btnAlphabet24.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet24.TabIndex = 108
        Me.btnAlphabet24.Tag = "Ч|X"
        Me.btnAlphabet24.UseVisualStyleBackColor = False
        '
        'btnAlphabet23
        '
        Me.btnAlphabet23.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet23.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet23.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet23.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet23.IsComboButton = False
        Me.btnAlphabet23.Location = New System.Drawing.Point(6, 118)
        Me.btnAlphabet23.Name = "btnAlphabet23"
        Me.btnAlphabet23.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet23.TabIndex = 107
        Me.btnAlphabet23.Tag = "Ц|W"
        Me.btnAlphabet23.UseVisualStyleBackColor = False
        '
        'btnAlphabet15
        '
        Me.btnAlphabet15.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet15.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet15.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet15.IsComboButton = False
        Me.btnAlphabet15.Location = New System.Drawing.Point(177, 61)
        Me.btnAlphabet15.Name = "btnAlphabet15"
        Me.btnAlphabet15.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet15.TabIndex = 106
        Me.btnAlphabet15.Tag = "О|O"
        Me.btnAlphabet15.UseVisualStyleBackColor = False
        '
        'btnAlphabet14
        '
        Me.btnAlphabet14.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet14.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet14.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet14.IsComboButton = False
        Me.btnAlphabet14.Location = New System.Drawing.Point(120, 61)
        Me.btnAlphabet14.Name = "btnAlphabet14"
        Me.btnAlphabet14.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet14.TabIndex = 105
        Me.btnAlphabet14.Tag = "Н|N"
        Me.btnAlphabet14.UseVisualStyleBackColor = False
        '
        'btnAlphabet13
        '
        Me.btnAlphabet13.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet13.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet13.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet13.IsComboButton = False
        Me.btnAlphabet13.Location = New System.Drawing.Point(63, 61)
        Me.btnAlphabet13.Name = "btnAlphabet13"
        Me.btnAlphabet13.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet13.TabIndex = 104
        Me.btnAlphabet13.Tag = "М|M"
        Me.btnAlphabet13.UseVisualStyleBackColor = False
        '
        'btnAlphabet12
        '
        Me.btnAlphabet12.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet12.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet12.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet12.IsComboButton = False
        Me.btnAlphabet12.Location = New System.Drawing.Point(6, 61)
        Me.btnAlphabet12.Name = "btnAlphabet12"
        Me.btnAlphabet12.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet12.TabIndex = 103
        Me.btnAlphabet12.Tag = "Л|L"
        Me.btnAlphabet12.UseVisualStyleBackColor = False
        '
        'btnAlphabet4
        '
        Me.btnAlphabet4.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet4.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet4.IsComboButton = False
        Me.btnAlphabet4.Location = New System.Drawing.Point(177, 4)
        Me.btnAlphabet4.Name = "btnAlphabet4"
        Me.btnAlphabet4.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet4.TabIndex = 102
        Me.btnAlphabet4.Tag = "Г|D"
        Me.btnAlphabet4.UseVisualStyleBackColor = False
        '
        'btnAlphabet3
        '
        Me.btnAlphabet3.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet3.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet3.IsComboButton = False
        Me.btnAlphabet3.Location = New System.Drawing.Point(120, 4)
        Me.btnAlphabet3.Name = "btnAlphabet3"
        Me.btnAlphabet3.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet3.TabIndex = 101
        Me.btnAlphabet3.Tag = "В|C"
        Me.btnAlphabet3.UseVisualStyleBackColor = False
        '
        'btnAlphabet2
        '
        Me.btnAlphabet2.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet2.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet2.IsComboButton = False
        Me.btnAlphabet2.Location = New System.Drawing.Point(63, 4)
        Me.btnAlphabet2.Name = "btnAlphabet2"
        Me.btnAlphabet2.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet2.TabIndex = 100
        Me.btnAlphabet2.Tag = "Б|B"
        Me.btnAlphabet2.UseVisualStyleBackColor = False
        '
        'btnAlphabet1
        '
        Me.btnAlphabet1.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet1.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet1.IsComboButton = False
        Me.btnAlphabet1.Location = New System.Drawing.Point(6, 4)
        Me.btnAlphabet1.Name = "btnAlphabet1"
        Me.btnAlphabet1.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet1.TabIndex = 99
        Me.btnAlphabet1.Tag = "А|A"
        Me.btnAlphabet1.UseVisualStyleBackColor = False
        '
        'btnSpecialReturn
        '
        Me.btnSpecialReturn.BackColor = System.Drawing.SystemColors.Control
        Me.btnSpecialReturn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSpecialReturn.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSpecialReturn.ForeColor = System.Drawing.Color.RoyalBlue
        Me.btnSpecialReturn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSpecialReturn.IsComboButton = False
        Me.btnSpecialReturn.Location = New System.Drawing.Point(951, 67)
        Me.btnSpecialReturn.Name = "btnSpecialReturn"
        Me.btnSpecialReturn.Size = New System.Drawing.Size(60, 187)
        Me.btnSpecialReturn.TabIndex = 98
        Me.btnSpecialReturn.Text = "ENTER"
        Me.btnSpecialReturn.UseVisualStyleBackColor = False
        '
        'btnChangeUser
        '
        Me.btnChangeUser.BackColor = System.Drawing.SystemColors.Control
        Me.btnChangeUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnChangeUser.Image = CType(resources.GetObject("btnChangeUser.Image"), System.Drawing.Image)
        Me.btnChangeUser.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnChangeUser.IsComboButton = False
        Me.btnChangeUser.Location = New System.Drawing.Point(690, 140)
        Me.btnChangeUser.Name = "btnChangeUser"
        Me.btnChangeUser.Size = New System.Drawing.Size(55, 113)
        Me.btnChangeUser.TabIndex = 97
        Me.btnChangeUser.UseVisualStyleBackColor = False
        '
        'btnLanguage
        '
        Me.btnLanguage.BackColor = System.Drawing.SystemColors.HotTrack
        Me.btnLanguage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnLanguage.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold)
        Me.btnLanguage.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnLanguage.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnLanguage.IsComboButton = False
        Me.btnLanguage.Location = New System.Drawing.Point(951, 4)
        Me.btnLanguage.Name = "btnLanguage"
        Me.btnLanguage.Size = New System.Drawing.Size(61, 61)
        Me.btnLanguage.TabIndex = 96
        Me.btnLanguage.Text = "BG"
        Me.btnLanguage.UseVisualStyleBackColor = False
        '
        'btnSpecialDelete
        '
        Me.btnSpecialDelete.BackColor = System.Drawing.SystemColors.Control
        Me.btnSpecialDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSpecialDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnSpecialDelete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSpecialDelete.IsComboButton = False
        Me.btnSpecialDelete.Location = New System.Drawing.Point(642, 61)
        Me.btnSpecialDelete.Name = "btnSpecialDelete"
        Me.btnSpecialDelete.Size = New System.Drawing.Size(105, 55)
        Me.btnSpecialDelete.TabIndex = 95
        Me.btnSpecialDelete.Text = "Del"
        Me.btnSpecialDelete.UseVisualStyleBackColor = False
        '
        'btnSpecialClear
        '
        Me.btnSpecialClear.BackColor = System.Drawing.SystemColors.Control
        Me.btnSpecialClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSpecialClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnSpecialClear.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSpecialClear.IsComboButton = False
        Me.btnSpecialClear.Location = New System.Drawing.Point(642, 4)
        Me.btnSpecialClear.Name = "btnSpecialClear"
        Me.btnSpecialClear.Size = New System.Drawing.Size(105, 55)
        Me.btnSpecialClear.TabIndex = 94
        Me.btnSpecialClear.Text = "Clear"
        Me.btnSpecialClear.UseVisualStyleBackColor = False
        '
        'btnSpecialArrowRight
        '
        Me.btnSpecialArrowRight.BackColor = System.Drawing.SystemColors.Control
        Me.btnSpecialArrowRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnSpecialArrowRight.Image = CType(resources.GetObject("btnSpecialArrowRight.Image"), System.Drawing.Image)
        Me.btnSpecialArrowRight.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSpecialArrowRight.IsComboButton = False
        Me.btnSpecialArrowRight.Location = New System.Drawing.Point(634, 197)
        Me.btnSpecialArrowRight.Name = "btnSpecialArrowRight"
        Me.btnSpecialArrowRight.Size = New System.Drawing.Size(55, 55)
        Me.btnSpecialArrowRight.TabIndex = 93
        Me.btnSpecialArrowRight.UseVisualStyleBackColor = False
        '
        'btnSpecialArrowDown
        '
        Me.btnSpecialArrowDown.BackColor = System.Drawing.SystemColors.Control
        Me.btnSpecialArrowDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnSpecialArrowDown.Image = CType(resources.GetObject("btnSpecialArrowDown.Image"), System.Drawing.Image)
        Me.btnSpecialArrowDown.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSpecialArrowDown.IsComboButton = False
        Me.btnSpecialArrowDown.Location = New System.Drawing.Point(634, 140)
        Me.btnSpecialArrowDown.Name = "btnSpecialArrowDown"
        Me.btnSpecialArrowDown.Size = New System.Drawing.Size(55, 55)
        Me.btnSpecialArrowDown.TabIndex = 92
        Me.btnSpecialArrowDown.UseVisualStyleBackColor = False
        '
        'btnSpecialArrowLeft
        '
        Me.btnSpecialArrowLeft.BackColor = System.Drawing.SystemColors.Control
        Me.btnSpecialArrowLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnSpecialArrowLeft.Image = CType(resources.GetObject("btnSpecialArrowLeft.Image"), System.Drawing.Image)
        Me.btnSpecialArrowLeft.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSpecialArrowLeft.IsComboButton = False
        Me.btnSpecialArrowLeft.Location = New System.Drawing.Point(578, 197)
        Me.btnSpecialArrowLeft.Name = "btnSpecialArrowLeft"
        Me.btnSpecialArrowLeft.Size = New System.Drawing.Size(55, 55)
        Me.btnSpecialArrowLeft.TabIndex = 91
        Me.btnSpecialArrowLeft.UseVisualStyleBackColor = False
        '
        'btnSpecialArrowUP
        '
        Me.btnSpecialArrowUP.BackColor = System.Drawing.SystemColors.Control
        Me.btnSpecialArrowUP.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnSpecialArrowUP.Image = CType(resources.GetObject("btnSpecialArrowUP.Image"), System.Drawing.Image)
        Me.btnSpecialArrowUP.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSpecialArrowUP.IsComboButton = False
        Me.btnSpecialArrowUP.Location = New System.Drawing.Point(578, 140)
        Me.btnSpecialArrowUP.Name = "btnSpecialArrowUP"
        Me.btnSpecialArrowUP.Size = New System.Drawing.Size(55, 55)
        Me.btnSpecialArrowUP.TabIndex = 90
        Me.btnSpecialArrowUP.UseVisualStyleBackColor = False
        '
        'btnSpecialEnter
        '
        Me.btnSpecialEnter.BackColor = System.Drawing.SystemColors.Control
        Me.btnSpecialEnter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSpecialEnter.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnSpecialEnter.ForeColor = System.Drawing.Color.RoyalBlue
        Me.btnSpecialEnter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSpecialEnter.IsComboButton = False
        Me.btnSpecialEnter.Location = New System.Drawing.Point(254, 210)
        Me.btnSpecialEnter.Name = "btnSpecialEnter"
        Me.btnSpecialEnter.Size = New System.Drawing.Size(120, 44)
        Me.btnSpecialEnter.TabIndex = 89
        Me.btnSpecialEnter.Text = "ENTER"
        '
        'btnSpecialSpace
        '
        Me.btnSpecialSpace.BackColor = System.Drawing.SystemColors.Control
        Me.btnSpecialSpace.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSpecialSpace.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnSpecialSpace.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSpecialSpace.IsComboButton = False
        Me.btnSpecialSpace.Location = New System.Drawing.Point(130, 210)
        Me.btnSpecialSpace.Name = "btnSpecialSpace"
        Me.btnSpecialSpace.Size = New System.Drawing.Size(120, 44)
        Me.btnSpecialSpace.TabIndex = 88
        Me.btnSpecialSpace.Text = "SPACE"
        Me.btnSpecialSpace.UseVisualStyleBackColor = False
        '
        'btnAlphabet32
        '
        Me.btnAlphabet32.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet32.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet32.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet32.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet32.IsComboButton = False
        Me.btnAlphabet32.Location = New System.Drawing.Point(519, 118)
        Me.btnAlphabet32.Name = "btnAlphabet32"
        Me.btnAlphabet32.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet32.TabIndex = 87
        Me.btnAlphabet32.Tag = "Я| "
        Me.btnAlphabet32.UseVisualStyleBackColor = False
        '
        'btnAlphabet31
        '
        Me.btnAlphabet31.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet31.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet31.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet31.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet31.IsComboButton = False
        Me.btnAlphabet31.Location = New System.Drawing.Point(462, 118)
        Me.btnAlphabet31.Name = "btnAlphabet31"
        Me.btnAlphabet31.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet31.TabIndex = 86
        Me.btnAlphabet31.Tag = "Ю| "
        Me.btnAlphabet31.UseVisualStyleBackColor = False
        '
        'btnAlphabet30
        '
        Me.btnAlphabet30.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet30.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet30.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet30.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet30.IsComboButton = False
        Me.btnAlphabet30.Location = New System.Drawing.Point(405, 118)
        Me.btnAlphabet30.Name = "btnAlphabet30"
        Me.btnAlphabet30.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet30.TabIndex = 85
        Me.btnAlphabet30.Tag = "Э| "
        Me.btnAlphabet30.UseVisualStyleBackColor = False
        '
        'btnAlphabet29
        '
        Me.btnAlphabet29.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet29.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet29.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet29.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet29.IsComboButton = False
        Me.btnAlphabet29.Location = New System.Drawing.Point(348, 118)
        Me.btnAlphabet29.Name = "btnAlphabet29"
        Me.btnAlphabet29.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet29.TabIndex = 84
        Me.btnAlphabet29.Tag = "Ь| "
        Me.btnAlphabet29.UseVisualStyleBackColor = False
        '
        'btnAlphabet28
        '
        Me.btnAlphabet28.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet28.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet28.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet28.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet28.IsComboButton = False
        Me.btnAlphabet28.Location = New System.Drawing.Point(291, 118)
        Me.btnAlphabet28.Name = "btnAlphabet28"
        Me.btnAlphabet28.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet28.TabIndex = 83
        Me.btnAlphabet28.Tag = "Ы| "
        Me.btnAlphabet28.UseVisualStyleBackColor = False
        '
        'btnAlphabet27
        '
        Me.btnAlphabet27.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet27.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet27.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet27.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet27.IsComboButton = False
        Me.btnAlphabet27.Location = New System.Drawing.Point(234, 118)
        Me.btnAlphabet27.Name = "btnAlphabet27"
        Me.btnAlphabet27.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet27.TabIndex = 82
        Me.btnAlphabet27.Tag = "Ъ| "
        Me.btnAlphabet27.UseVisualStyleBackColor = False
        '
        'btnAlphabet22
        '
        Me.btnAlphabet22.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet22.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet22.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet22.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet22.IsComboButton = False
        Me.btnAlphabet22.Location = New System.Drawing.Point(576, 61)
        Me.btnAlphabet22.Name = "btnAlphabet22"
        Me.btnAlphabet22.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet22.TabIndex = 81
        Me.btnAlphabet22.Tag = "Х|V"
        Me.btnAlphabet22.UseVisualStyleBackColor = False
        '
        'btnAlphabet21
        '
        Me.btnAlphabet21.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet21.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet21.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet21.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet21.IsComboButton = False
        Me.btnAlphabet21.Location = New System.Drawing.Point(519, 61)
        Me.btnAlphabet21.Name = "btnAlphabet21"
        Me.btnAlphabet21.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet21.TabIndex = 80
        Me.btnAlphabet21.Tag = "Ф|U"
        Me.btnAlphabet21.UseVisualStyleBackColor = False
        '
        'btnAlphabet20
        '
        Me.btnAlphabet20.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet20.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet20.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet20.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet20.IsComboButton = False
        Me.btnAlphabet20.Location = New System.Drawing.Point(462, 61)
        Me.btnAlphabet20.Name = "btnAlphabet20"
        Me.btnAlphabet20.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet20.TabIndex = 79
        Me.btnAlphabet20.Tag = "У|T"
        Me.btnAlphabet20.UseVisualStyleBackColor = False
        '
        'btnAlphabet19
        '
        Me.btnAlphabet19.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet19.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet19.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet19.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet19.IsComboButton = False
        Me.btnAlphabet19.Location = New System.Drawing.Point(405, 61)
        Me.btnAlphabet19.Name = "btnAlphabet19"
        Me.btnAlphabet19.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet19.TabIndex = 78
        Me.btnAlphabet19.Tag = "Т|S"
        Me.btnAlphabet19.UseVisualStyleBackColor = False
        '
        'btnAlphabet18
        '
        Me.btnAlphabet18.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet18.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet18.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet18.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet18.IsComboButton = False
        Me.btnAlphabet18.Location = New System.Drawing.Point(348, 61)
        Me.btnAlphabet18.Name = "btnAlphabet18"
        Me.btnAlphabet18.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet18.TabIndex = 77
        Me.btnAlphabet18.Tag = "С|R"
        Me.btnAlphabet18.UseVisualStyleBackColor = False
        '
        'btnAlphabet17
        '
        Me.btnAlphabet17.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet17.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet17.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet17.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet17.IsComboButton = False
        Me.btnAlphabet17.Location = New System.Drawing.Point(291, 61)
        Me.btnAlphabet17.Name = "btnAlphabet17"
        Me.btnAlphabet17.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet17.TabIndex = 76
        Me.btnAlphabet17.Tag = "Р|Q"
        Me.btnAlphabet17.UseVisualStyleBackColor = False
        '
        'btnAlphabet16
        '
        Me.btnAlphabet16.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet16.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet16.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet16.IsComboButton = False
        Me.btnAlphabet16.Location = New System.Drawing.Point(234, 61)
        Me.btnAlphabet16.Name = "btnAlphabet16"
        Me.btnAlphabet16.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet16.TabIndex = 75
        Me.btnAlphabet16.Tag = "П|P"
        Me.btnAlphabet16.UseVisualStyleBackColor = False
        '
        'btnAlphabet11
        '
        Me.btnAlphabet11.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet11.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet11.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet11.IsComboButton = False
        Me.btnAlphabet11.Location = New System.Drawing.Point(576, 4)
        Me.btnAlphabet11.Name = "btnAlphabet11"
        Me.btnAlphabet11.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet11.TabIndex = 74
        Me.btnAlphabet11.Tag = "К|K"
        Me.btnAlphabet11.UseVisualStyleBackColor = False
        '
        'btnAlphabet10
        '
        Me.btnAlphabet10.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet10.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet10.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet10.IsComboButton = False
        Me.btnAlphabet10.Location = New System.Drawing.Point(519, 4)
        Me.btnAlphabet10.Name = "btnAlphabet10"
        Me.btnAlphabet10.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet10.TabIndex = 73
        Me.btnAlphabet10.Tag = "Й|J"
        Me.btnAlphabet10.UseVisualStyleBackColor = False
        '
        'btnAlphabet9
        '
        Me.btnAlphabet9.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet9.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet9.IsComboButton = False
        Me.btnAlphabet9.Location = New System.Drawing.Point(462, 4)
        Me.btnAlphabet9.Name = "btnAlphabet9"
        Me.btnAlphabet9.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet9.TabIndex = 72
        Me.btnAlphabet9.Tag = "И|I"
        Me.btnAlphabet9.UseVisualStyleBackColor = False
        '
        'btnAlphabet8
        '
        Me.btnAlphabet8.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet8.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet8.IsComboButton = False
        Me.btnAlphabet8.Location = New System.Drawing.Point(405, 4)
        Me.btnAlphabet8.Name = "btnAlphabet8"
        Me.btnAlphabet8.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet8.TabIndex = 71
        Me.btnAlphabet8.Tag = "З|H"
        Me.btnAlphabet8.UseVisualStyleBackColor = False
        '
        'btnAlphabet7
        '
        Me.btnAlphabet7.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet7.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet7.IsComboButton = False
        Me.btnAlphabet7.Location = New System.Drawing.Point(348, 4)
        Me.btnAlphabet7.Name = "btnAlphabet7"
        Me.btnAlphabet7.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet7.TabIndex = 70
        Me.btnAlphabet7.Tag = "Ж|G"
        Me.btnAlphabet7.UseVisualStyleBackColor = False
        '
        'btnAlphabet6
        '
        Me.btnAlphabet6.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet6.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet6.IsComboButton = False
        Me.btnAlphabet6.Location = New System.Drawing.Point(291, 4)
        Me.btnAlphabet6.Name = "btnAlphabet6"
        Me.btnAlphabet6.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet6.TabIndex = 69
        Me.btnAlphabet6.Tag = "Е|F"
        Me.btnAlphabet6.UseVisualStyleBackColor = False
        '
        'btnAlphabet5
        '
        Me.btnAlphabet5.BackColor = System.Drawing.SystemColors.Control
        Me.btnAlphabet5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAlphabet5.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold)
        Me.btnAlphabet5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAlphabet5.IsComboButton = False
        Me.btnAlphabet5.Location = New System.Drawing.Point(234, 4)
        Me.btnAlphabet5.Name = "btnAlphabet5"
        Me.btnAlphabet5.Size = New System.Drawing.Size(55, 55)
        Me.btnAlphabet5.TabIndex = 68
        Me.btnAlphabet5.Tag = "Д|E"
        Me.btnAlphabet5.UseVisualStyleBackColor = False
        '
        'btnDigit00
        '
        Me.btnDigit00.BackColor = System.Drawing.SystemColors.Control
        Me.btnDigit00.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDigit00.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold)
        Me.btnDigit00.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDigit00.IsComboButton = False
        Me.btnDigit00.Location = New System.Drawing.Point(885, 193)
        Me.btnDigit00.Name = "btnDigit00"
        Me.btnDigit00.Size = New System.Drawing.Size(61, 61)
        Me.btnDigit00.TabIndex = 67
        Me.btnDigit00.Text = "00"
        Me.btnDigit00.UseVisualStyleBackColor = False
        '
        'btnDigit0
        '
        Me.btnDigit0.BackColor = System.Drawing.SystemColors.Control
        Me.btnDigit0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDigit0.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold)
        Me.btnDigit0.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDigit0.IsComboButton = False
        Me.btnDigit0.Location = New System.Drawing.Point(822, 193)
        Me.btnDigit0.Name = "btnDigit0"
        Me.btnDigit0.Size = New System.Drawing.Size(61, 61)
        Me.btnDigit0.TabIndex = 66
        Me.btnDigit0.Text = "0"
        Me.btnDigit0.UseVisualStyleBackColor = False
        '
        'btnDigitDot
        '
        Me.btnDigitDot.BackColor = System.Drawing.SystemColors.Control
        Me.btnDigitDot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDigitDot.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold)
        Me.btnDigitDot.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDigitDot.IsComboButton = False
        Me.btnDigitDot.Location = New System.Drawing.Point(759, 193)
        Me.btnDigitDot.Name = "btnDigitDot"
        Me.btnDigitDot.Size = New System.Drawing.Size(61, 61)
        Me.btnDigitDot.TabIndex = 65
        Me.btnDigitDot.Text = "."
        Me.btnDigitDot.UseVisualStyleBackColor = False
        '
        'btnDigit9
        '
        Me.btnDigit9.BackColor = System.Drawing.SystemColors.Control
        Me.btnDigit9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDigit9.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold)
        Me.btnDigit9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDigit9.IsComboButton = False
        Me.btnDigit9.Location = New System.Drawing.Point(885, 4)
        Me.btnDigit9.Name = "btnDigit9"
        Me.btnDigit9.Size = New System.Drawing.Size(61, 61)
        Me.btnDigit9.TabIndex = 64
        Me.btnDigit9.Text = "9"
        Me.btnDigit9.UseVisualStyleBackColor = False
        '
        'btnDigit8
        '
        Me.btnDigit8.BackColor = System.Drawing.SystemColors.Control
        Me.btnDigit8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDigit8.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold)
        Me.btnDigit8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDigit8.IsComboButton = False
        Me.btnDigit8.Location = New System.Drawing.Point(822, 4)
        Me.btnDigit8.Name = "btnDigit8"
        Me.btnDigit8.Size = New System.Drawing.Size(61, 61)
        Me.btnDigit8.TabIndex = 63
        Me.btnDigit8.Text = "8"
        Me.btnDigit8.UseVisualStyleBackColor = False
        '
        'btnDigit7
        '
        Me.btnDigit7.BackColor = System.Drawing.SystemColors.Control
        Me.btnDigit7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDigit7.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold)
        Me.btnDigit7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDigit7.IsComboButton = False
        Me.btnDigit7.Location = New System.Drawing.Point(759, 4)
        Me.btnDigit7.Name = "btnDigit7"
        Me.btnDigit7.Size = New System.Drawing.Size(61, 61)
        Me.btnDigit7.TabIndex = 62
        Me.btnDigit7.Text = "7"
        Me.btnDigit7.UseVisualStyleBackColor = False
        '
        'btnDigit6
        '
        Me.btnDigit6.BackColor = System.Drawing.SystemColors.Control
        Me.btnDigit6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDigit6.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold)
        Me.btnDigit6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDigit6.IsComboButton = False
        Me.btnDigit6.Location = New System.Drawing.Point(885, 67)
        Me.btnDigit6.Name = "btnDigit6"
        Me.btnDigit6.Size = New System.Drawing.Size(61, 61)
        Me.btnDigit6.TabIndex = 61
        Me.btnDigit6.Text = "6"
        Me.btnDigit6.UseVisualStyleBackColor = False
        '
        'btnDigit5
        '
        Me.btnDigit5.BackColor = System.Drawing.SystemColors.Control
        Me.btnDigit5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDigit5.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold)
        Me.btnDigit5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDigit5.IsComboButton = False
        Me.btnDigit5.Location = New System.Drawing.Point(822, 67)
        Me.btnDigit5.Name = "btnDigit5"
        Me.btnDigit5.Size = New System.Drawing.Size(61, 61)
        Me.btnDigit5.TabIndex = 60
        Me.btnDigit5.Text = "5"
        Me.btnDigit5.UseVisualStyleBackColor = False
        '
        'btnDigit4
        '
        Me.btnDigit4.BackColor = System.Drawing.SystemColors.Control
        Me.btnDigit4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDigit4.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold)
        Me.btnDigit4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDigit4.IsComboButton = False
        Me.btnDigit4.Location = New System.Drawing.Point(759, 67)
        Me.btnDigit4.Name = "btnDigit4"
        Me.btnDigit4.Size = New System.Drawing.Size(61, 61)
        Me.btnDigit4.TabIndex = 59
        Me.btnDigit4.Text = "4"
        Me.btnDigit4.UseVisualStyleBackColor = False
        '
        'btnDigit3
        '
        Me.btnDigit3.BackColor = System.Drawing.SystemColors.Control
        Me.btnDigit3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDigit3.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold)
        Me.btnDigit3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDigit3.IsComboButton = False
        Me.btnDigit3.Location = New System.Drawing.Point(885, 130)
        Me.btnDigit3.Name = "btnDigit3"
        Me.btnDigit3.Size = New System.Drawing.Size(61, 61)
        Me.btnDigit3.TabIndex = 58
        Me.btnDigit3.Text = "3"
        Me.btnDigit3.UseVisualStyleBackColor = False
        '
        'btnDigit2
        '
        Me.btnDigit2.BackColor = System.Drawing.SystemColors.Control
        Me.btnDigit2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDigit2.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold)
        Me.btnDigit2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDigit2.IsComboButton = False
        Me.btnDigit2.Location = New System.Drawing.Point(822, 130)
        Me.btnDigit2.Name = "btnDigit2"
        Me.btnDigit2.Size = New System.Drawing.Size(61, 61)
        Me.btnDigit2.TabIndex = 57
        Me.btnDigit2.Text = "2"
        Me.btnDigit2.UseVisualStyleBackColor = False
        '
        'btnDigit1
        '
        Me.btnDigit1.BackColor = System.Drawing.SystemColors.Control
        Me.btnDigit1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDigit1.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold)
        Me.btnDigit1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDigit1.IsComboButton = False
        Me.btnDigit1.Location = New System.Drawing.Point(759, 130)
        Me.btnDigit1.Name = "btnDigit1"
        Me.btnDigit1.Size = New System.Drawing.Size(61, 61)
        Me.btnDigit1.TabIndex = 56
        Me.btnDigit1.Text = "1"
        Me.btnDigit1.UseVisualStyleBackColor = False
        '
        'lblTSTotal
        '
        Me.lblTSTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold)
        Me.lblTSTotal.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTSTotal.Location = New System.Drawing.Point(340, 200)
        Me.lblTSTotal.Name = "lblTSTotal"
        Me.lblTSTotal.Size = New System.Drawing.Size(260, 23)
        Me.lblTSTotal.TabIndex = 112
        Me.lblTSTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTSTotal.Visible = False
        '
        'lblPartnerCaption
        '
        Me.lblPartnerCaption.AutoSize = True
        Me.lblPartnerCaption.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.lblPartnerCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblPartnerCaption.Location = New System.Drawing.Point(6, 175)
        Me.lblPartnerCaption.Name = "lblPartnerCaption"
        Me.lblPartnerCaption.Size = New System.Drawing.Size(100, 28)
        Me.lblPartnerCaption.Text = "Партньор"
        '
        'lblObjectCaption
        '
        Me.lblObjectCaption.AutoSize = True
        Me.lblObjectCaption.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.lblObjectCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblObjectCaption.Location = New System.Drawing.Point(220, 175)
        Me.lblObjectCaption.Name = "lblObjectCaption"
        Me.lblObjectCaption.Size = New System.Drawing.Size(100, 28)
        Me.lblObjectCaption.Text = "Обект"
        '
        'btnNote2
        '
        Me.btnNote2.AutoSize = False
        Me.btnNote2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnNote2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.btnNote2.IsComboButton = False
        Me.btnNote2.Location = New System.Drawing.Point(470, 175)
        Me.btnNote2.Name = "btnNote2"
        Me.btnNote2.Size = New System.Drawing.Size(103, 23)
        Me.btnNote2.TabIndex = 115
        Me.btnNote2.Text = "Забележка"
        '
        'TouchScreenForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(888, 506)
        Me.Controls.Add(Me.pnlTouchScreen)
        Me.MinimumSize = New System.Drawing.Size(635, 400)
        Me.Name = "TouchScreenForm"
        Me.Controls.SetChildIndex(Me.pnlTouchScreen, 0)
        Me.pnlTouchScreen.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
