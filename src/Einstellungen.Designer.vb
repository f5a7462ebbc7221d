<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Einstellungen
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Einstellungen))
        Me.btnSave = New System.Windows.Forms.Button()
        Me.tfToken = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tfDate = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnPruefen = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbSSL = New System.Windows.Forms.CheckBox()
        Me.tfURL = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbHeaderTickets = New System.Windows.Forms.CheckBox()
        Me.cbHeaderVorgang = New System.Windows.Forms.CheckBox()
        Me.cbMailAnfuegen = New System.Windows.Forms.CheckBox()
        Me.cbVorgangsMailadresse = New System.Windows.Forms.CheckBox()
        Me.cbTicketMailadresse = New System.Windows.Forms.CheckBox()
        Me.tbMail = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbModVertrieb = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(9, 521)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(364, 61)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Speichern"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'tfToken
        '
        Me.tfToken.Enabled = False
        Me.tfToken.Location = New System.Drawing.Point(9, 404)
        Me.tfToken.Name = "tfToken"
        Me.tfToken.Size = New System.Drawing.Size(297, 20)
        Me.tfToken.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 388)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Token (Key):"
        '
        'tfDate
        '
        Me.tfDate.Enabled = False
        Me.tfDate.Location = New System.Drawing.Point(9, 441)
        Me.tfDate.Name = "tfDate"
        Me.tfDate.Size = New System.Drawing.Size(297, 20)
        Me.tfDate.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 424)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(109, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Token (Ablaufdatum):"
        '
        'btnPruefen
        '
        Me.btnPruefen.Location = New System.Drawing.Point(9, 489)
        Me.btnPruefen.Name = "btnPruefen"
        Me.btnPruefen.Size = New System.Drawing.Size(364, 25)
        Me.btnPruefen.TabIndex = 8
        Me.btnPruefen.Text = "Verbindung prüfen"
        Me.btnPruefen.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(312, 402)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(55, 57)
        Me.btnDelete.TabIndex = 9
        Me.btnDelete.Text = "Token löschen"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbSSL)
        Me.GroupBox1.Controls.Add(Me.tfURL)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 49)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(361, 103)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "URL Einstellungen"
        '
        'cbSSL
        '
        Me.cbSSL.AutoSize = True
        Me.cbSSL.Location = New System.Drawing.Point(14, 64)
        Me.cbSSL.Name = "cbSSL"
        Me.cbSSL.Size = New System.Drawing.Size(46, 17)
        Me.cbSSL.TabIndex = 10
        Me.cbSSL.Text = "SSL"
        Me.cbSSL.UseVisualStyleBackColor = True
        '
        'tfURL
        '
        Me.tfURL.Location = New System.Drawing.Point(14, 37)
        Me.tfURL.Name = "tfURL"
        Me.tfURL.Size = New System.Drawing.Size(329, 20)
        Me.tfURL.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "URL (Hauptmenü):"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbHeaderTickets)
        Me.GroupBox2.Controls.Add(Me.cbHeaderVorgang)
        Me.GroupBox2.Controls.Add(Me.cbMailAnfuegen)
        Me.GroupBox2.Controls.Add(Me.cbVorgangsMailadresse)
        Me.GroupBox2.Controls.Add(Me.cbTicketMailadresse)
        Me.GroupBox2.Controls.Add(Me.tbMail)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.cbModVertrieb)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 158)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(361, 219)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Weitere Einstellungen"
        '
        'cbHeaderTickets
        '
        Me.cbHeaderTickets.AutoSize = True
        Me.cbHeaderTickets.Location = New System.Drawing.Point(6, 195)
        Me.cbHeaderTickets.Name = "cbHeaderTickets"
        Me.cbHeaderTickets.Size = New System.Drawing.Size(284, 17)
        Me.cbHeaderTickets.TabIndex = 18
        Me.cbHeaderTickets.Text = "E-Mail-Header in neuen Eintrag schreiben (Bei Tickets)"
        Me.cbHeaderTickets.UseVisualStyleBackColor = True
        '
        'cbHeaderVorgang
        '
        Me.cbHeaderVorgang.AutoSize = True
        Me.cbHeaderVorgang.Location = New System.Drawing.Point(6, 172)
        Me.cbHeaderVorgang.Name = "cbHeaderVorgang"
        Me.cbHeaderVorgang.Size = New System.Drawing.Size(301, 17)
        Me.cbHeaderVorgang.TabIndex = 17
        Me.cbHeaderVorgang.Text = "E-Mail-Header in neuen Eintrag schreiben (Bei Vorgängen)"
        Me.cbHeaderVorgang.UseVisualStyleBackColor = True
        '
        'cbMailAnfuegen
        '
        Me.cbMailAnfuegen.AutoSize = True
        Me.cbMailAnfuegen.Location = New System.Drawing.Point(6, 149)
        Me.cbMailAnfuegen.Name = "cbMailAnfuegen"
        Me.cbMailAnfuegen.Size = New System.Drawing.Size(179, 17)
        Me.cbMailAnfuegen.TabIndex = 16
        Me.cbMailAnfuegen.Text = "Original-E-Mail als Datei anfügen"
        Me.cbMailAnfuegen.UseVisualStyleBackColor = True
        '
        'cbVorgangsMailadresse
        '
        Me.cbVorgangsMailadresse.AutoSize = True
        Me.cbVorgangsMailadresse.Location = New System.Drawing.Point(6, 121)
        Me.cbVorgangsMailadresse.Name = "cbVorgangsMailadresse"
        Me.cbVorgangsMailadresse.Size = New System.Drawing.Size(217, 17)
        Me.cbVorgangsMailadresse.TabIndex = 15
        Me.cbVorgangsMailadresse.Text = "E-Mail-Adresse bei Vorgängen ignorieren"
        Me.cbVorgangsMailadresse.UseVisualStyleBackColor = True
        '
        'cbTicketMailadresse
        '
        Me.cbTicketMailadresse.AutoSize = True
        Me.cbTicketMailadresse.Location = New System.Drawing.Point(7, 98)
        Me.cbTicketMailadresse.Name = "cbTicketMailadresse"
        Me.cbTicketMailadresse.Size = New System.Drawing.Size(200, 17)
        Me.cbTicketMailadresse.TabIndex = 14
        Me.cbTicketMailadresse.Text = "E-Mail-Adresse bei Tickets ignorieren"
        Me.cbTicketMailadresse.UseVisualStyleBackColor = True
        '
        'tbMail
        '
        Me.tbMail.Location = New System.Drawing.Point(6, 71)
        Me.tbMail.Name = "tbMail"
        Me.tbMail.Size = New System.Drawing.Size(334, 20)
        Me.tbMail.TabIndex = 13
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 55)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(113, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Eigene E-Mail-Adresse"
        '
        'cbModVertrieb
        '
        Me.cbModVertrieb.AutoSize = True
        Me.cbModVertrieb.Location = New System.Drawing.Point(7, 19)
        Me.cbModVertrieb.Name = "cbModVertrieb"
        Me.cbModVertrieb.Size = New System.Drawing.Size(165, 17)
        Me.cbModVertrieb.TabIndex = 11
        Me.cbModVertrieb.Text = "belritro.VERTRIEB anzeigen"
        Me.cbModVertrieb.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(93, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Version 2.7.3.0"
        '
        'Einstellungen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(385, 594)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnPruefen)
        Me.Controls.Add(Me.tfDate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tfToken)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnSave)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Einstellungen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "belritro - Einstellungen"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents tfToken As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tfDate As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnPruefen As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbSSL As System.Windows.Forms.CheckBox
    Friend WithEvents tfURL As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbModVertrieb As System.Windows.Forms.CheckBox
    Friend WithEvents tbMail As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbVorgangsMailadresse As System.Windows.Forms.CheckBox
    Friend WithEvents cbTicketMailadresse As System.Windows.Forms.CheckBox
    Friend WithEvents cbMailAnfuegen As System.Windows.Forms.CheckBox
    Friend WithEvents cbHeaderTickets As System.Windows.Forms.CheckBox
    Friend WithEvents cbHeaderVorgang As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
