Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Resources
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Public NotInheritable Class MyMessageBox

	<DllImport("user32.dll", EntryPoint:="MessageBeep", CharSet:=CharSet.Auto)>
	Protected Shared Function MessageBeep(ByVal type As UInt32) As Boolean
	End Function
	''' <summary>
	''' Sound code that ShowDialog passes to MessageBeep; the Icone setter writes it, and until then
	''' it stays 0.
	''' </summary>
	Dim _beep As Integer = 0
	''' <summary>
	''' Shared by every instance and keyed by message text, so a "don't show again" choice for one
	''' text carries over to later boxes with the same text.
	''' </summary>
	Private Shared _ht As New Hashtable
	''' <summary>
	''' InitializeComponent runs inside the scope of a MyCultureOverride built from lang, which is
	''' disposed as soon as the form's controls are built.
	''' </summary>
	Public Sub New(ByVal lang As String, Optional ByVal asHtml As Boolean = False)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		Using New MyCultureOverride(lang)
			InitializeComponent()
		End Using

		Me._asHtml = asHtml

		' Message writes both the text box and the browser, so hiding one here decides which view
		' shows the text.
		If asHtml Then
			Me.TextBox1.Visible = False
		Else
			Me.WebBrowser1.Visible = False
		End If

		Me.Icon = My.Resources.cyretia

	End Sub

	Dim _helpfile As String
	Public Property Url() As String
		Get
			Return btFace.Url
		End Get
		Set(ByVal value As String)
			btFace.Url = value
		End Set
	End Property
	Public Property HelpFile() As String
		Get
			Return _helpfile
		End Get
		Set(ByVal Value As String)
			_helpfile = Value
			' In Visual Basic a string compared with Nothing also equals "", so an empty help file
			' hides the help button as well.
			Me.btAjuda.Visible = HelpFile <> Nothing
		End Set
	End Property

    Dim _Topico As String
	Public Property Topico() As String
		Get
			Return _Topico
		End Get
		Set(ByVal Value As String)
			_Topico = Value
		End Set
	End Property

    Public Property Titulo() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property
    Dim _CheckState As CheckState
    Public Property CheckState() As CheckState
        Get
            Return _CheckState
        End Get
        Set(ByVal Value As CheckState)
            _CheckState = Value
            btNaoMostrar.Visible = Value
            ' Changing Checked raises btNaoMostrar_CheckedChanged, which writes _ht under the
            ' current Message, so Message has to be set before this property, as both Show and
            ' ShowHtml do.
            btNaoMostrar.Checked = Value = Utils5.CheckState.Sim
        End Set
    End Property
    Dim _asHtml As Boolean
    Public Property Message() As String
		Get
			Return Me.TextBox1.Text
		End Get
        Set(ByVal Value As String)
			TextBox1.Text = Value
            WebBrowser1.DocumentText = Value
            If Not _asHtml Then
                Dim largura As Integer = 0
                Dim altura As Integer = 0
                ' With the string converted to a Char, the split happens on the carriage return
                ' alone, so each later piece still starts with its line feed, and Count is its
                ' character count.
                Dim ls = Value.Split(vbCrLf)
                For Each s In ls
                    largura = Math.Max(largura, s.Count)
                    ' Estimates each line's pixel width at half the font height per character plus
                    ' 100; for example, with a font height of 16, a 100-character line gives
                    ' 100*8+100 = 900.
                    Dim h = s.Count * TextBox1.Font.Height / 2 + 100
                    If h > 700 Then
                        ' A line wider than 700 adds the extra rows it will wrap into: 900/700 is
                        ' about 1.29, which rounds to 1 in the Integer.
                        altura += h / 700
                    End If
                Next
                ' Width follows the longest line but stays between 350 and 700; the 900 from the
                ' example is capped at 700.
                Me.Width = Math.Min(Math.Max(350, largura * TextBox1.Font.Height / 2 + 100), 700)
                ' Height counts the text box lines plus the wrap rows at 1.1 font heights each,
                ' with a floor of 100, plus 110 for the rest of the form; 2 lines plus 1 wrap row
                ' at height 16 give 52.8, which is raised to 100, for 210.
                Me.Height = Math.Max(100, (TextBox1.Lines.Count + altura) * TextBox1.Font.Height * 1.1) + 110
            End If
		End Set
	End Property

	Public Property Estilo() As System.Windows.Forms.MessageBoxButtons
		Get
			Return _estilo
		End Get
		Set(ByVal Value As System.Windows.Forms.MessageBoxButtons)
			_estilo = Value
			Me.bt_Ignore.Visible = _
				Estilo = MessageBoxButtons.AbortRetryIgnore
			Me.bt_OK.Visible = _
				Estilo = MessageBoxButtons.OK _
				Or Estilo = MessageBoxButtons.OKCancel
			Me.bt_Sim.Visible = _
				Estilo = MessageBoxButtons.YesNo _
				Or Estilo = MessageBoxButtons.YesNoCancel
			Me.bt_Nao.Visible = _
				Estilo = MessageBoxButtons.YesNo _
				Or Estilo = MessageBoxButtons.YesNoCancel
			Me.bt_Cancel.Visible = _
				Estilo = MessageBoxButtons.OKCancel _
				Or Estilo = MessageBoxButtons.YesNoCancel _
				Or Estilo = MessageBoxButtons.RetryCancel
			Me.bt_Abort.Visible = _
				Estilo = MessageBoxButtons.AbortRetryIgnore
			Me.bt_Retry.Visible = _
				Estilo = MessageBoxButtons.RetryCancel _
				Or Estilo = MessageBoxButtons.AbortRetryIgnore
		End Set
	End Property
	Private _estilo As System.Windows.Forms.MessageBoxButtons

	Private _icone As System.Windows.Forms.MessageBoxIcon

	Public Property Icone() As System.Windows.Forms.MessageBoxIcon
		Get
			Return _icone
		End Get
		Set(ByVal Value As System.Windows.Forms.MessageBoxIcon)
			_icone = Value
			Select Case Icone
				Case MessageBoxIcon.Error, MessageBoxIcon.Stop
					Me.Img.Image = My.Resources._error
					' The icon's value, 16, is also MessageBeep's code for the error sound.
					_beep = MessageBoxIcon.Error
                Case MessageBoxIcon.Exclamation
                    Me.Img.Image = My.Resources.exclamation
                    _beep = 0
                Case MessageBoxIcon.Information
                    Me.Img.Image = My.Resources.information
                    _beep = 0
                Case MessageBoxIcon.Question
                    Me.Img.Image = My.Resources.question
                    _beep = 0
                ' Any other icon leaves both the image and the beep code as they were.
                Case Else
            End Select
		End Set
	End Property

	''' <summary>
	''' The shorter overloads fill in defaults and end in the eight-argument Show: Information icon,
	''' OK button, no help, and CheckState Sem.
	''' </summary>
	Public Overloads Shared Function Show(ByVal lang As String, ByVal titulo As String, ByVal Msg As String) As System.Windows.Forms.DialogResult
		Return Show(lang, titulo, Msg, MessageBoxIcon.Information, MessageBoxButtons.OK, Nothing, Nothing)
	End Function
    Public Overloads Shared Function Show(ByVal lang As String, ByVal titulo As String, ByVal Msg As String, ByVal icone As MessageBoxIcon) As System.Windows.Forms.DialogResult
        Return Show(lang, titulo, Msg, icone, MessageBoxButtons.OK, Nothing, Nothing)
    End Function
    Public Overloads Shared Function Show(ByVal lang As String, ByVal Titulo As String,
                ByVal Msg As String, ByVal icone As MessageBoxIcon,
                ByVal estilo As MessageBoxButtons, ByVal help As String,
                ByVal topico As String) As System.Windows.Forms.DialogResult
        Return Show(lang, Titulo, Msg, icone, estilo, help, topico, Utils5.CheckState.Sem)
    End Function
    ''' <summary>
    ''' Because this is Overloads and not Overrides, it runs only when the call goes through a
    ''' MyMessageBox reference.
    ''' </summary>
    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
        ' A message whose stored state is Sim returns Cancel without showing or beeping.
        If _ht(Me.Message) = Utils5.CheckState.Sim Then
            Return Windows.Forms.DialogResult.Cancel
        Else
            ' Otherwise the stored state for this text becomes the box's CheckState, which the
            ' checkbox can change while the dialog is open.
            _ht(Me.Message) = Me.CheckState
        End If
        MessageBeep(Me._beep)
        Return MyBase.ShowDialog()
    End Function

    Public Overloads Shared Function Show(ByVal lang As String, ByVal Titulo As String, _
			ByVal Msg As String, ByVal icone As MessageBoxIcon, _
            ByVal estilo As MessageBoxButtons, ByVal help As String, _
            ByVal topico As String, ByVal Check As CheckState) As System.Windows.Forms.DialogResult
		' x records the last step reached, so the fallback box in the Catch shows how far the
		' setup got.
		Dim x As Integer = 1
		Try
			x = 2
            ' A message with no carriage return gets a leading blank line.
            If Msg.Split(vbCrLf).Count = 1 Then
                Msg = vbCrLf & Msg
            End If
			x = 3
			Using MyMsg As New MyMessageBox(lang)
				x = 4
				With MyMsg
					.Titulo = Titulo
					.Icone = icone
					.Estilo = estilo
					.HelpFile = help
					.Topico = topico
					.Message = Msg
                    .CheckState = Check
                    x = 5
                    Return .ShowDialog()
				End With
			End Using
		Catch
            ' If any step fails, the message goes to the plain MsgBox, with the step number on its
            ' last line.
            Return MsgBox(Msg & vbCrLf & x)
		End Try
	End Function
    ''' <summary>
    ''' Same setup as Show, but in the browser view, with no leading line break and no fallback on
    ''' failure.
    ''' </summary>
    Public Overloads Shared Function ShowHtml(ByVal lang As String, ByVal Titulo As String, _
		   ByVal html As String, ByVal icone As MessageBoxIcon, _
           ByVal estilo As MessageBoxButtons, ByVal help As String, _
           ByVal topico As String, ByVal Check As CheckState) As System.Windows.Forms.DialogResult
        Using MyMsg As New MyMessageBox(lang, True)
            With MyMsg
                .Titulo = Titulo
                .Icone = icone
                .Estilo = estilo
                .HelpFile = help
                .Topico = topico
                .Message = html
                .CheckState = Check
                Return .ShowDialog()
            End With
        End Using
    End Function

	Private Sub btAjuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAjuda.Click
		' Topico is passed to Help.ShowHelp as the third argument, with no parent control.
		Windows.Forms.Help.ShowHelp(Nothing, Me.HelpFile, Me.Topico)
	End Sub

	''' <summary>
	''' Every result button shares this handler, which sets DialogResult from the sender and then
	''' closes the modal form.
	''' </summary>
	Private Sub bt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Abort.Click, bt_Cancel.Click, bt_Ignore.Click, bt_Nao.Click, bt_OK.Click, bt_Retry.Click, bt_Sim.Click
		If sender Is Me.bt_Abort Then
			Me.DialogResult = DialogResult.Abort
		ElseIf sender Is Me.bt_Cancel Then
			Me.DialogResult = DialogResult.Cancel
		ElseIf sender Is Me.bt_Ignore Then
			Me.DialogResult = DialogResult.Ignore
		ElseIf sender Is Me.bt_Nao Then
			Me.DialogResult = DialogResult.No
		ElseIf sender Is Me.bt_OK Then
			Me.DialogResult = DialogResult.OK
		ElseIf sender Is Me.bt_Retry Then
			Me.DialogResult = DialogResult.Retry
		ElseIf sender Is Me.bt_Sim Then
			Me.DialogResult = DialogResult.Yes
		Else
			Me.DialogResult = DialogResult.None
		End If
		Me.Close()
	End Sub
    Private Sub btNaoMostrar_CheckedChanged(sender As Object, e As EventArgs) Handles btNaoMostrar.CheckedChanged
        ' Ticking or clearing the box stores Sim or Nao for this exact message text, and
        ' ShowDialog checks that entry the next time the same text is shown.
        _ht(Me.Message) = If(btNaoMostrar.Checked, Utils5.CheckState.Sim, Utils5.CheckState.Nao)
    End Sub

    Private Sub Img_DoubleClick(sender As Object, e As EventArgs) Handles Img.DoubleClick
        ' Double-clicking the icon opens a TetrisGame form as a modal dialog over the message box.
        Dim frm As New TetrisGame
        frm.ShowDialog()
    End Sub

    Private Sub MyMessageBox_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Enter presses the default button for the current button style; for styles with no branch
        ' here, nothing happens.
        If e.KeyCode = Keys.Enter Then
            Select Case Estilo
                Case Windows.Forms.MessageBoxButtons.OKCancel, Windows.Forms.MessageBoxButtons.OK
                    Me.bt_OK.PerformClick()
                Case Windows.Forms.DialogResult.No
                    Me.bt_Sim.PerformClick()
                Case Windows.Forms.MessageBoxButtons.AbortRetryIgnore
                    Me.bt_Retry.PerformClick()
                Case Windows.Forms.MessageBoxButtons.YesNoCancel
                Case Windows.Forms.MessageBoxButtons.YesNo
                Case Windows.Forms.DialogResult.Yes
                Case Windows.Forms.MessageBoxButtons.RetryCancel
                    Me.bt_Retry.PerformClick()
            End Select
        End If
        ' Escape presses Cancel or Abort where the style has one.
        If e.KeyCode = Keys.Escape Then
            Select Case Estilo
                Case Windows.Forms.MessageBoxButtons.OKCancel
                    Me.bt_Cancel.PerformClick()
                Case Windows.Forms.MessageBoxButtons.RetryCancel
                    Me.bt_Cancel.PerformClick()
                Case Windows.Forms.MessageBoxButtons.AbortRetryIgnore
                    Me.bt_Abort.PerformClick()
                Case Windows.Forms.MessageBoxButtons.YesNoCancel
                    Me.bt_Cancel.PerformClick()
                ' For any other style, Escape closes the form with DialogResult None.
                Case Else
                    Me.DialogResult = DialogResult.None
                    Me.Close()
            End Select
        End If
    End Sub

End Class
