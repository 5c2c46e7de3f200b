<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Start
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Start))
        Me.txt_IP_1 = New System.Windows.Forms.TextBox()
        Me.txt_IP_2 = New System.Windows.Forms.TextBox()
        Me.txt_IP_3 = New System.Windows.Forms.TextBox()
        Me.txt_IP_4 = New System.Windows.Forms.TextBox()
        Me.txt_Port = New System.Windows.Forms.ComboBox()
        Me.Klawisz_zmien_IP = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Klawisz_koniec = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Klawisz_sprawdz_IP = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txt_IP_1
        '
        Me.txt_IP_1.Location = New System.Drawing.Point(34, 43)
        Me.txt_IP_1.MaxLength = 3
        Me.txt_IP_1.Name = "txt_IP_1"
        Me.txt_IP_1.Size = New System.Drawing.Size(40, 20)
        Me.txt_IP_1.TabIndex = 0
        Me.txt_IP_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_IP_2
        '
        Me.txt_IP_2.Location = New System.Drawing.Point(80, 43)
        Me.txt_IP_2.MaxLength = 3
        Me.txt_IP_2.Name = "txt_IP_2"
        Me.txt_IP_2.Size = New System.Drawing.Size(40, 20)
        Me.txt_IP_2.TabIndex = 1
        Me.txt_IP_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_IP_3
        '
        Me.txt_IP_3.Location = New System.Drawing.Point(126, 43)
        Me.txt_IP_3.MaxLength = 3
        Me.txt_IP_3.Name = "txt_IP_3"
        Me.txt_IP_3.Size = New System.Drawing.Size(40, 20)
        Me.txt_IP_3.TabIndex = 2
        Me.txt_IP_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_IP_4
        '
        Me.txt_IP_4.Location = New System.Drawing.Point(172, 43)
        Me.txt_IP_4.MaxLength = 3
        Me.txt_IP_4.Name = "txt_IP_4"
        Me.txt_IP_4.Size = New System.Drawing.Size(40, 20)
        Me.txt_IP_4.TabIndex = 3
        Me.txt_IP_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_Port
        '
        Me.txt_Port.FormattingEnabled = True
        Me.txt_Port.Items.AddRange(New Object() {"1007", "1008", "1009", "1010"})
        Me.txt_Port.Location = New System.Drawing.Point(34, 96)
        Me.txt_Port.Name = "txt_Port"
        Me.txt_Port.Size = New System.Drawing.Size(72, 21)
        Me.txt_Port.TabIndex = 5
        Me.txt_Port.Text = "1007"
        '
        'Klawisz_zmien_IP
        '
        Me.Klawisz_zmien_IP.Location = New System.Drawing.Point(34, 136)
        Me.Klawisz_zmien_IP.Name = "Klawisz_zmien_IP"
        Me.Klawisz_zmien_IP.Size = New System.Drawing.Size(121, 28)
        Me.Klawisz_zmien_IP.TabIndex = 6
        Me.Klawisz_zmien_IP.Text = "Zmień IP"
        Me.Klawisz_zmien_IP.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(31, 201)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(249, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "adres tego komputera :  192 . 168 . 0 . xxx"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(40, 228)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(211, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "( proszę nie ustawiać :  192 . 168 . 0 . 100 )"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label3.Location = New System.Drawing.Point(31, 257)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(210, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "zwora na płytce w położeniu PROG"
        '
        'Klawisz_koniec
        '
        Me.Klawisz_koniec.Location = New System.Drawing.Point(233, 9)
        Me.Klawisz_koniec.Name = "Klawisz_koniec"
        Me.Klawisz_koniec.Size = New System.Drawing.Size(96, 28)
        Me.Klawisz_koniec.TabIndex = 10
        Me.Klawisz_koniec.Text = "Koniec"
        Me.Klawisz_koniec.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(31, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "adres IP"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(40, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(26, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Port"
        '
        'Klawisz_sprawdz_IP
        '
        Me.Klawisz_sprawdz_IP.Location = New System.Drawing.Point(182, 136)
        Me.Klawisz_sprawdz_IP.Name = "Klawisz_sprawdz_IP"
        Me.Klawisz_sprawdz_IP.Size = New System.Drawing.Size(121, 28)
        Me.Klawisz_sprawdz_IP.TabIndex = 13
        Me.Klawisz_sprawdz_IP.Text = "Sprawdź IP"
        Me.Klawisz_sprawdz_IP.UseVisualStyleBackColor = True
        '
        'Start
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(334, 311)
        Me.Controls.Add(Me.Klawisz_sprawdz_IP)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Klawisz_koniec)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Klawisz_zmien_IP)
        Me.Controls.Add(Me.txt_Port)
        Me.Controls.Add(Me.txt_IP_4)
        Me.Controls.Add(Me.txt_IP_3)
        Me.Controls.Add(Me.txt_IP_2)
        Me.Controls.Add(Me.txt_IP_1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Start"
        Me.Text = "zmiana adresu IP"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txt_IP_1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_IP_2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_IP_3 As System.Windows.Forms.TextBox
    Friend WithEvents txt_IP_4 As System.Windows.Forms.TextBox
    Friend WithEvents txt_Port As System.Windows.Forms.ComboBox
    Friend WithEvents Klawisz_zmien_IP As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Klawisz_koniec As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Klawisz_sprawdz_IP As System.Windows.Forms.Button

End Class
