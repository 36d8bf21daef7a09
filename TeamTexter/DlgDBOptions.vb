Imports TTexter

Public Class DlgDBOptions
    Inherits System.Windows.Forms.Form

    Dim db As DataBase.AccessDBClass
    Public m_Option As DataBase.OPTION_INFO

    Dim SaveName As String
    Dim SaveNumber As String
    ''' <summary>
    ''' ADD_DATA means the dialog adds a new option. o_section means it edits an existing one.
    ''' </summary>
    Dim State As DataBase.MOD_LEVEL = DataBase.MOD_LEVEL.ADD_DATA

#Region " Windows Form Designer generated code "


    ''' <summary>
    ''' Edits the named option if the category has it. Otherwise it starts a new option in cat.
    ''' </summary>
    Public Sub New(ByRef dbaseptr As DataBase.AccessDBClass, ByVal cat As String, ByRef name As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        db = dbaseptr

        If name <> "" Then
            m_Option = db.GetOption(cat, name)
        End If

        ' m_Option is Nothing here when name is empty or no such option exists, so the dialog
        ' falls back to adding.
        If Not (m_Option Is Nothing) Then
            State = DataBase.MOD_LEVEL.o_section
        Else
            m_Option = New DataBase.OPTION_INFO
            m_Option.Category = cat
        End If


        'Add any initialization after the InitializeComponent() call
    End Sub

    'New item
    Public Sub New(ByRef dbaseptr As DataBase.AccessDBClass, ByVal cat As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_Option = New DataBase.OPTION_INFO
        m_Option.Category = cat

        db = dbaseptr

    End Sub

    Public Sub New(ByRef dbaseptr As DataBase.AccessDBClass, ByRef op As DataBase.OPTION_INFO)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_Option = op
        db = dbaseptr

        SaveName = op.Type
        SaveNumber = op.Parm1
        State = DataBase.MOD_LEVEL.o_section

    End Sub

#End Region

    Private Sub OptionsDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Keeps the values as loaded, so OK can still find and compare against the original entry
        ' after the user edits them.
        SaveName = m_Option.Type
        SaveNumber = m_Option.Parm1

        TextBox1.Text = m_Option.Type
        TextBox2.Text = m_Option.Parm1
        TextBox3.Text = m_Option.Description


    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim opt As DataBase.OPTION_INFO
        Dim existing As DataBase.OPTION_INFO
        'Load the variables
        m_Option.Type = TextBox1.Text.ToUpper
        m_Option.Parm1 = TextBox2.Text
        m_Option.Description = TextBox3.Text

        ' Options from other categories are never checked, so the same code may be used in two
        ' categories.
        Dim opts() As DataBase.OPTION_INFO = db.GetAllOptions(m_Option.Category)
        'Check for a dup Parm1
        If Not opts Is Nothing Then
            For Each opt In opts

                ' A matching Parm1 on a different Type is rejected, unless it equals the Parm1
                ' this option had when opened.
                If opt.Parm1 = m_Option.Parm1 And Not opt.Type = m_Option.Type Then
                    If opt.Parm1 <> SaveNumber Then

                        MsgBox("Duplicate " + Label2.Text + " " + m_Option.Parm1, MsgBoxStyle.Information, "Error")
                        Exit Sub
                    End If
                End If
            Next
        End If


        ' SaveName is the Type as loaded, so an option whose Type was changed is still found by
        ' its old key.
        If State = DataBase.MOD_LEVEL.o_section Then
            'Modify; a new Type that another option already has is refused, as in add mode.
            If m_Option.Type <> SaveName AndAlso db.GetOption(m_Option.Category, m_Option.Type) IsNot Nothing Then
                MsgBox(Label1.Text + " " + m_Option.Type + " Already exis", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
            db.ModOption(m_Option.Category, SaveName, m_Option)

        Else
            'Add new
            existing = db.GetOption(m_Option.Category, m_Option.Type)

            ' In add mode an existing Type is refused rather than overwritten.
            If existing Is Nothing Then
                db.AddOption(m_Option)
            Else
                MsgBox(Label1.Text + " " + m_Option.Type + " Already exis", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
        End If

        ' This is reached only after a save. Every error exits earlier and leaves the dialog open.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
