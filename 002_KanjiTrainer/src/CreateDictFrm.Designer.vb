Partial Class CreateDictFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Size = New System.Drawing.Size(96, 16)
        Me.Label1.Text = "Dictionary name:"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(104, 8)
        Me.TextBox1.Size = New System.Drawing.Size(200, 20)
        Me.TextBox1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(312, 8)
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "New"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(400, 8)
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Open..."
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(488, 8)
        Me.Button3.Size = New System.Drawing.Size(80, 24)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "Save..."
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ListView1.Font = New System.Drawing.Font("MS Mincho", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.MultiSelect = False
        Me.ListView1.Location = New System.Drawing.Point(8, 40)
        Me.ListView1.Size = New System.Drawing.Size(560, 200)
        Me.ListView1.TabIndex = 4
        Me.ListView1.View = System.Windows.Forms.View.Details
        Me.ColumnHeader1.Text = "Full name"
        Me.ColumnHeader1.Width = 200
        Me.ColumnHeader2.Text = "Reading"
        Me.ColumnHeader2.Width = 260
        Me.ColumnHeader3.Text = "Type"
        Me.ColumnHeader3.Width = 80
        '
        'Label2, TextBox2: name
        '
        Me.Label2.Location = New System.Drawing.Point(8, 252)
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.Text = "Name:"
        Me.TextBox2.Location = New System.Drawing.Point(72, 248)
        Me.TextBox2.Size = New System.Drawing.Size(120, 20)
        Me.TextBox2.TabIndex = 5
        '
        'Label3, TextBox3: full name
        '
        Me.Label3.Location = New System.Drawing.Point(200, 252)
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.Text = "Full name:"
        Me.TextBox3.Location = New System.Drawing.Point(264, 248)
        Me.TextBox3.Size = New System.Drawing.Size(176, 20)
        Me.TextBox3.TabIndex = 6
        '
        'ComboBox1: type
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(448, 248)
        Me.ComboBox1.Size = New System.Drawing.Size(120, 21)
        Me.ComboBox1.TabIndex = 7
        '
        'Label4, TextBox4: readings, one a line
        '
        Me.Label4.Location = New System.Drawing.Point(8, 280)
        Me.Label4.Size = New System.Drawing.Size(272, 16)
        Me.Label4.Text = "Readings (one a line):"
        Me.TextBox4.Location = New System.Drawing.Point(8, 296)
        Me.TextBox4.Multiline = True
        Me.TextBox4.Size = New System.Drawing.Size(272, 96)
        Me.TextBox4.TabIndex = 8
        '
        'Label5, TextBox5: translations, "code: text" a line
        '
        Me.Label5.Location = New System.Drawing.Point(296, 280)
        Me.Label5.Size = New System.Drawing.Size(272, 16)
        Me.Label5.Text = "Translations (one a line, e.g. en: water):"
        Me.TextBox5.Location = New System.Drawing.Point(296, 296)
        Me.TextBox5.Multiline = True
        Me.TextBox5.Size = New System.Drawing.Size(272, 96)
        Me.TextBox5.TabIndex = 9
        '
        'Button4, Button5, Button6: add, change, remove
        '
        Me.Button4.Location = New System.Drawing.Point(312, 400)
        Me.Button4.Size = New System.Drawing.Size(80, 24)
        Me.Button4.TabIndex = 10
        Me.Button4.Text = "Add"
        Me.Button5.Location = New System.Drawing.Point(400, 400)
        Me.Button5.Size = New System.Drawing.Size(80, 24)
        Me.Button5.TabIndex = 11
        Me.Button5.Text = "Change"
        Me.Button6.Location = New System.Drawing.Point(488, 400)
        Me.Button6.Size = New System.Drawing.Size(80, 24)
        Me.Button6.TabIndex = 12
        Me.Button6.Text = "Remove"
        '
        'CreateDictFrm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(576, 432)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.TextBox1, Me.Button1, Me.Button2, Me.Button3, Me.ListView1, Me.Label2, Me.TextBox2, Me.Label3, Me.TextBox3, Me.ComboBox1, Me.Label4, Me.TextBox4, Me.Label5, Me.TextBox5, Me.Button4, Me.Button5, Me.Button6})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "CreateDictFrm"
        Me.Text = "Edit dictionary"
        Me.ResumeLayout(False)

    End Sub

End Class
