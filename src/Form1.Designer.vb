<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        FolderBrowserDialog1 = New FolderBrowserDialog()
        Timer1 = New Timer(components)
        ToolTip1 = New ToolTip(components)
        FormSkin1 = New FormSkin With {.Dock = DockStyle.Fill}
        FlatClose1 = New FlatClose With {.Text = "X", .Bounds = New Rectangle(686, 4, 28, 24)}
        FlatMini1 = New FlatMini With {.Text = "_", .Bounds = New Rectangle(654, 4, 28, 24)}
        FlatTabControl1 = New FlatTabControl With {.Bounds = New Rectangle(8, 32, 706, 380)}
        InfoBar = New FlatStatusBar With {.Bounds = New Rectangle(8, 420, 706, 28), .TextAlign = ContentAlignment.MiddleLeft}
        TabJouez = New TabPage("Jouer")
        TabParamApp = New TabPage("Launcher")
        TabParamJeu = New TabPage("Jeu")
        TabMulti = New TabPage("Multijoueur")
        TabDebug = New TabPage("Maintenance")

        PictureBox1 = New PictureBox With {.Bounds = New Rectangle(10, 40, 670, 200), .Cursor = Cursors.Hand}
        FlatLabel1 = New FlatLabel With {.Text = "MOD LANTETRA", .Location = New Point(10, 10), .AutoSize = True}
        Panel1 = New Panel With {.Bounds = New Rectangle(10, 260, 300, 40)}
        LienSite = New FlatButton With {.Text = "Site", .Location = New Point(0, 5)}
        Forum = New FlatButton With {.Text = "Forum", .Location = New Point(90, 5)}
        Tuto = New FlatButton With {.Text = "Tutoriel", .Location = New Point(180, 5)}
        Jouer = New FlatButton With {.Bounds = New Rectangle(460, 255, 220, 50)}
        FlatProgressBar1 = New FlatProgressBar With {.Bounds = New Rectangle(10, 315, 670, 20), .Visible = False}

        FlatLabel2 = New FlatLabel With {.Text = "Dossier du jeu", .Location = New Point(10, 15), .AutoSize = True}
        TextBox1 = New TextBox With {.Bounds = New Rectangle(140, 12, 420, 20), .ReadOnly = True}
        FlatButton1 = New FlatButton With {.Text = "Parcourir", .Bounds = New Rectangle(570, 10, 100, 24)}
        FlatLabel3 = New FlatLabel With {.Text = "Mises à jour automatiques", .Location = New Point(10, 55), .AutoSize = True}
        FlatToggle1 = New FlatToggle With {.Location = New Point(300, 52)}
        FlatLabel4 = New FlatLabel With {.Text = "Vidéo d'introduction", .Location = New Point(10, 90), .AutoSize = True}
        FlatCheckBox1 = New FlatCheckBox With {.Location = New Point(300, 87)}
        FlatLabel12 = New FlatLabel With {.Text = "Fermer le launcher au lancement du jeu", .Location = New Point(10, 125), .AutoSize = True}
        FlatToggle3 = New FlatToggle With {.Location = New Point(300, 122)}

        FlatLabel5 = New FlatLabel With {.Text = "Largeur", .Location = New Point(10, 15), .AutoSize = True}
        TextBox2 = New TextBox With {.Bounds = New Rectangle(110, 12, 150, 20)}
        FlatLabel6 = New FlatLabel With {.Text = "Hauteur", .Location = New Point(10, 45), .AutoSize = True}
        TextBox3 = New TextBox With {.Bounds = New Rectangle(110, 42, 150, 20)}
        FlatLabel9 = New FlatLabel With {.Text = "Difficulté", .Location = New Point(10, 75), .AutoSize = True}
        FlatTrackBar1 = New FlatTrackBar With {.Bounds = New Rectangle(110, 70, 150, 40), .Maximum = 2}
        FlatLabel11 = New FlatLabel With {.Text = "Pseudo", .Location = New Point(10, 115), .AutoSize = True}
        TextBoxMultiplayerName = New TextBox With {.Bounds = New Rectangle(110, 112, 150, 20)}
        FlatButton2 = New FlatButton With {.Text = "Enregistrer", .Bounds = New Rectangle(110, 142, 150, 24)}
        FlatLabel7 = New FlatLabel With {.Text = "Reflets", .Location = New Point(300, 15), .AutoSize = True}
        FlatButton3 = New FlatButton With {.Text = "Activer", .Location = New Point(420, 10)}
        FlatButton4 = New FlatButton With {.Text = "Désactiver", .Location = New Point(510, 10)}
        FlatLabel8 = New FlatLabel With {.Text = "Tir", .Location = New Point(300, 50), .AutoSize = True}
        FlatButton5 = New FlatButton With {.Text = "Activer", .Location = New Point(420, 45)}
        FlatButton6 = New FlatButton With {.Text = "Désactiver", .Location = New Point(510, 45)}
        FlatLabel10 = New FlatLabel With {.Text = "Patch français", .Location = New Point(300, 85), .AutoSize = True}
        FlatButton7 = New FlatButton With {.Text = "Installer", .Location = New Point(420, 80)}
        FlatGroupBox1 = New FlatGroupBox With {.Text = "Zoom", .Bounds = New Rectangle(300, 115, 285, 50)}
        RadioButton1 = New RadioButton With {.Text = "Normal", .Location = New Point(10, 20)}
        RadioButton2 = New RadioButton With {.Text = "Élevé", .Location = New Point(140, 20)}
        GroupBox1 = New GroupBox With {.Text = "Unités", .Bounds = New Rectangle(10, 185, 670, 50)}
        CB_FP = New FlatCheckBox With {.Text = "FP", .Bounds = New Rectangle(10, 20, 100, 20)}
        CB_DEFI = New FlatCheckBox With {.Text = "DEFI", .Bounds = New Rectangle(120, 20, 100, 20)}
        CB_MED_SP = New FlatCheckBox With {.Text = "MED SP", .Bounds = New Rectangle(230, 20, 100, 20)}
        CB_SAMU = New FlatCheckBox With {.Text = "SAMU", .Bounds = New Rectangle(340, 20, 100, 20)}
        CB_CPI = New FlatCheckBox With {.Text = "CPI", .Bounds = New Rectangle(450, 20, 100, 20)}
        CB_CSP = New FlatCheckBox With {.Text = "CSP", .Bounds = New Rectangle(560, 20, 100, 20)}

        FlatButton17 = New FlatButton With {.Text = "Actualiser", .Bounds = New Rectangle(10, 10, 200, 24)}
        ListBox1 = New ListBox With {.Bounds = New Rectangle(10, 40, 200, 260)}
        TextBox5 = New TextBox With {.Bounds = New Rectangle(230, 40, 200, 20), .ReadOnly = True}
        TextBox8 = New TextBox With {.Bounds = New Rectangle(230, 70, 200, 20), .ReadOnly = True}
        TextBox6 = New TextBox With {.Bounds = New Rectangle(230, 100, 200, 20), .ReadOnly = True}
        TextBox7 = New TextBox With {.Bounds = New Rectangle(230, 130, 200, 20), .ReadOnly = True}
        TextBox10 = New TextBox With {.Bounds = New Rectangle(230, 160, 200, 20), .ReadOnly = True}
        TextBox9 = New TextBox With {.Bounds = New Rectangle(230, 190, 200, 20), .ReadOnly = True}
        FlatToggle4 = New FlatToggle With {.Text = "Mot de passe", .Bounds = New Rectangle(230, 220, 200, 20), .Enabled = False}
        FlatLabel14 = New FlatLabel With {.Text = "Copie rapide", .Location = New Point(460, 43), .AutoSize = True}
        FlatCheckBox2 = New FlatCheckBox With {.Location = New Point(580, 40)}
        FlatLabel15 = New FlatLabel With {.Text = "Parking", .Location = New Point(460, 73), .AutoSize = True}
        FlatToggle5 = New FlatToggle With {.Location = New Point(580, 70)}

        ButUpdate = New FlatButton With {.Text = "Rechercher une mise à jour", .Bounds = New Rectangle(10, 10, 220, 24)}
        FlatButton8 = New FlatButton With {.Text = "Réinstaller le mod", .Bounds = New Rectangle(10, 45, 220, 24)}
        FlatButton9 = New FlatButton With {.Text = "Supprimer le mod", .Bounds = New Rectangle(10, 80, 220, 24)}
        FlatButton12 = New FlatButton With {.Text = "Installer la version Lite", .Bounds = New Rectangle(10, 115, 220, 24)}
        FlatButton13 = New FlatButton With {.Text = "Version Lite", .Bounds = New Rectangle(240, 115, 220, 24)}
        FlatButton10 = New FlatButton With {.Text = "Journal", .Bounds = New Rectangle(240, 10, 220, 24)}
        FlatButton11 = New FlatButton With {.Text = "Nettoyer", .Bounds = New Rectangle(240, 45, 220, 24)}
        FlatProgressBar2 = New FlatProgressBar With {.Bounds = New Rectangle(10, 150, 450, 20), .Visible = False}

        Panel1.Controls.AddRange({LienSite, Forum, Tuto})
        TabJouez.Controls.AddRange({FlatLabel1, PictureBox1, Panel1, Jouer, FlatProgressBar1})
        TabParamApp.Controls.AddRange({FlatLabel2, TextBox1, FlatButton1, FlatLabel3, FlatToggle1, FlatLabel4, FlatCheckBox1, FlatLabel12, FlatToggle3})
        FlatGroupBox1.Controls.AddRange({RadioButton1, RadioButton2})
        GroupBox1.Controls.AddRange({CB_FP, CB_DEFI, CB_MED_SP, CB_SAMU, CB_CPI, CB_CSP})
        TabParamJeu.Controls.AddRange({FlatLabel5, TextBox2, FlatLabel6, TextBox3, FlatLabel9, FlatTrackBar1, FlatLabel11, TextBoxMultiplayerName, FlatButton2,
            FlatLabel7, FlatButton3, FlatButton4, FlatLabel8, FlatButton5, FlatButton6, FlatLabel10, FlatButton7, FlatGroupBox1, GroupBox1})
        TabMulti.Controls.AddRange({FlatButton17, ListBox1, TextBox5, TextBox8, TextBox6, TextBox7, TextBox10, TextBox9, FlatToggle4, FlatLabel14, FlatCheckBox2, FlatLabel15, FlatToggle5})
        TabDebug.Controls.AddRange({ButUpdate, FlatButton8, FlatButton9, FlatButton12, FlatButton13, FlatButton10, FlatButton11, FlatProgressBar2})
        FlatTabControl1.Controls.AddRange({TabJouez, TabParamApp, TabParamJeu, TabMulti, TabDebug})
        FormSkin1.Controls.AddRange({FlatMini1, FlatClose1, FlatTabControl1, InfoBar})
        Controls.Add(FormSkin1)
        ClientSize = New Size(722, 456)
        Text = "Launcher LANTETRA"
    End Sub

    Friend WithEvents FormSkin1 As FormSkin
    Friend WithEvents FlatClose1 As FlatClose
    Friend WithEvents FlatMini1 As FlatMini
    Friend WithEvents FlatTabControl1 As FlatTabControl
    Friend WithEvents TabJouez As System.Windows.Forms.TabPage
    Friend WithEvents FlatProgressBar1 As FlatProgressBar
    Friend WithEvents Jouer As FlatButton
    Friend WithEvents TabParamApp As System.Windows.Forms.TabPage
    Friend WithEvents LienSite As FlatButton
    Friend WithEvents Forum As FlatButton
    Friend WithEvents Tuto As FlatButton
    Friend WithEvents FlatLabel1 As FlatLabel
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents FlatButton1 As FlatButton
    Friend WithEvents FlatLabel2 As FlatLabel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TabParamJeu As System.Windows.Forms.TabPage
    Friend WithEvents TabDebug As System.Windows.Forms.TabPage
    Friend WithEvents FlatToggle1 As FlatToggle
    Friend WithEvents FlatLabel4 As FlatLabel
    Friend WithEvents FlatLabel3 As FlatLabel
    Friend WithEvents InfoBar As FlatStatusBar
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents FlatButton2 As FlatButton
    Friend WithEvents FlatLabel6 As FlatLabel
    Friend WithEvents FlatLabel5 As FlatLabel
    Friend WithEvents CB_FP As FlatCheckBox
    Friend WithEvents CB_DEFI As FlatCheckBox
    Friend WithEvents CB_MED_SP As FlatCheckBox
    Friend WithEvents CB_SAMU As FlatCheckBox
    Friend WithEvents CB_CPI As FlatCheckBox
    Friend WithEvents CB_CSP As FlatCheckBox
    Friend WithEvents FlatButton3 As FlatButton
    Friend WithEvents FlatButton4 As FlatButton
    Friend WithEvents FlatLabel8 As FlatLabel
    Friend WithEvents FlatLabel7 As FlatLabel
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents FlatButton5 As FlatButton
    Friend WithEvents FlatButton6 As FlatButton
    Friend WithEvents FlatTrackBar1 As FlatTrackBar
    Friend WithEvents FlatLabel9 As FlatLabel
    Friend WithEvents FlatLabel10 As FlatLabel
    Friend WithEvents FlatButton7 As FlatButton
    Friend WithEvents FlatGroupBox1 As FlatGroupBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents TabMulti As System.Windows.Forms.TabPage
    Friend WithEvents FlatButton8 As FlatButton
    Friend WithEvents FlatButton11 As FlatButton
    Friend WithEvents FlatButton10 As FlatButton
    Friend WithEvents FlatButton9 As FlatButton
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents FlatToggle3 As FlatToggle
    Friend WithEvents FlatLabel12 As FlatLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TextBoxMultiplayerName As System.Windows.Forms.TextBox
    Friend WithEvents FlatLabel11 As FlatLabel
    Friend WithEvents FlatCheckBox1 As FlatCheckBox
    Friend WithEvents FlatLabel14 As FlatLabel
    Friend WithEvents FlatLabel15 As FlatLabel
    Friend WithEvents FlatButton12 As FlatButton
    Friend WithEvents FlatButton13 As FlatButton
    Friend WithEvents ButUpdate As FlatButton
    Friend WithEvents FlatButton17 As FlatButton
    Friend WithEvents FlatProgressBar2 As FlatProgressBar
End Class
