' A Windows Forms window shows three buttons captioned to generate brain.cpp, memscanf.cpp and
' memassayf.cpp, each with an info-coloured label beside it, plus a label reading "... in this
' .exe's directory". Shared Main starts the message loop on a new instance. The Load handler then
' fills three parallel 23-slot tables, gs, levl and b, whose entries at the same index belong
' together. Slots 0–8 and 10–21 are filled, while slots 9 and 22 keep their defaults of zero or
' Nothing.
Partial Public Class braintyper
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only a true disposing call releases the designer container; the base class is disposed
        ' either way.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.braincppType = New System.Windows.Forms.Button
        Me.memscanfType = New System.Windows.Forms.Button
        Me.memassayfType = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(112, 144)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 32)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "... in this .exe's directory"
        '
        'braincppType
        '
        Me.braincppType.Location = New System.Drawing.Point(8, 8)
        Me.braincppType.Name = "braincppType"
        Me.braincppType.Size = New System.Drawing.Size(200, 32)
        Me.braincppType.TabIndex = 1
        Me.braincppType.Text = "Generate brain.cpp"
        '
        'memscanfType
        '
        Me.memscanfType.Location = New System.Drawing.Point(8, 48)
        Me.memscanfType.Name = "memscanfType"
        Me.memscanfType.Size = New System.Drawing.Size(200, 32)
        Me.memscanfType.TabIndex = 2
        Me.memscanfType.Text = "Generate memscanf.cpp"
        '
        'memassayfType
        '
        Me.memassayfType.Location = New System.Drawing.Point(8, 88)
        Me.memassayfType.Name = "memassayfType"
        Me.memassayfType.Size = New System.Drawing.Size(200, 32)
        Me.memassayfType.TabIndex = 3
        Me.memassayfType.Text = "Generate memassayf.cpp"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Info
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(216, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 24)
        Me.Label2.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Info
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(216, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 24)
        Me.Label3.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Info
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(216, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 24)
        Me.Label4.TabIndex = 6
        '
        'braintyper
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(296, 184)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.Label3, Me.Label2, Me.memassayfType, Me.memscanfType, Me.braincppType, Me.Label1})
        Me.Name = "braintyper"
        Me.Text = "braintyper"
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents memassayfType As System.Windows.Forms.Button
    Friend WithEvents memscanfType As System.Windows.Forms.Button
    Friend WithEvents braincppType As System.Windows.Forms.Button
    'Declaration, initialization, whatnot
    Private outpath As String
    Private nxt As Long
    Private lp As Long
    Private a As Long
    ''' <summary>
    ''' Declaring with upper bound 22 gives 23 slots, indexed 0 through 22, matching gs and levl.
    ''' </summary>
    Private b(22) As Long
    Private level As String
    Private i As Long
    Private j As Long
    'source
    Private srce As Integer
    Private srce2 As Integer
    Private trgt As Integer
    Private gs(22) As Integer
    Private levl(22) As String

    Shared Sub Main()
        Application.Run(New braintyper())

    End Sub


    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label


    Private Sub braintyper_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Slots 10–17 repeat slots 0–7, values come in equal pairs, slot 8 extends the 256 run,
        ' and slots 18–21 all hold 64.
        gs(0) = 4
        gs(1) = 4
        gs(2) = 16
        gs(3) = 16
        gs(4) = 64
        gs(5) = 64
        gs(6) = 256
        gs(7) = 256
        gs(8) = 256
        gs(10) = 4
        gs(11) = 4
        gs(12) = 16
        gs(13) = 16
        gs(14) = 64
        gs(15) = 64
        gs(16) = 256
        gs(17) = 256
        gs(18) = 64
        gs(19) = 64
        gs(20) = 64
        gs(21) = 64

        ' Names alternate IN/OUT with index parity except ASSC at slot 8, and slots 10–17 repeat
        ' slots 0–7.
        levl(0) = "IN_A"
        levl(1) = "OUTA"
        levl(2) = "IN_B"
        levl(3) = "OUTB"
        levl(4) = "IN_C"
        levl(5) = "OUTC"
        levl(6) = "IN_D"
        levl(7) = "OUTD"
        levl(8) = "ASSC"
        levl(10) = "IN_A"
        levl(11) = "OUTA"
        levl(12) = "IN_B"
        levl(13) = "OUTB"
        levl(14) = "IN_C"
        levl(15) = "OUTC"
        levl(16) = "IN_D"
        levl(17) = "OUTD"
        levl(18) = "IHI1"
        levl(19) = "OHI1"
        levl(20) = "IHI2"
        levl(21) = "OHI2"

        ' Each b entry is 256 times the gs entry at the same index, for example gs(2)=16 gives
        ' b(2)=4096 and gs(18)=64 gives b(18)=16384.
        b(0) = 1024
        b(1) = 1024
        b(2) = 4096
        b(3) = 4096
        b(4) = 16384
        b(5) = 16384
        b(6) = 65536
        b(7) = 65536
        b(8) = 65536
        b(10) = 1024
        b(11) = 1024
        b(12) = 4096
        b(13) = 4096
        b(14) = 16384
        b(15) = 16384
        b(16) = 65536
        b(17) = 65536
        b(18) = 16384
        b(19) = 16384
        b(20) = 16384
        b(21) = 16384

    End Sub


End Class
