' A button strip in which each click runs two handlers: a default one attached in the constructor
' (close the parent form with a result, or show help) and a Handles-wired raiser of a public
' event. DisableDefaultEvent detaches only the defaults, so the events keep firing and a parent
' can supply its own behavior.
Imports System.ComponentModel

Public Class OkCancelHelp
    Inherits UserControl

    Sub New()


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler btOk.Click, AddressOf btOk_Click
        AddHandler btCancel.Click, AddressOf btCancel_Click
        AddHandler btAjuda.Click, AddressOf btAjuda_Click

    End Sub

    Private Sub btAjuda_Click(sender As Object, e As EventArgs)
        ' Opens HELPFILE at Topico, so both must be set before Help is clicked.
        Help.ShowHelp(Nothing, Me.HELPFILE, Me.Topico)
    End Sub

    Private Sub btOk_Click(sender As Object, e As EventArgs)
        ' A parent form must exist; setting DialogResult before Close is what a ShowDialog caller
        ' reads back.
        Me.ParentForm.DialogResult = DialogResult.OK
        Me.ParentForm.Close()
    End Sub

    Private Sub btCancel_Click(sender As Object, e As EventArgs)
        Me.ParentForm.DialogResult = DialogResult.Cancel
        Me.ParentForm.Close()
    End Sub

    ''' <summary>
    ''' bt is a set of flags, e.g. OK Or Cancel detaches both defaults and leaves Help's.
    ''' </summary>
    Public Sub DisableDefaultEvent(bt As OkCancelHelpButtons)
        If (bt And OkCancelHelpButtons.OK) = OkCancelHelpButtons.OK Then
            RemoveHandler btOk.Click, AddressOf btOk_Click
        End If
        If (bt And OkCancelHelpButtons.Cancel) = OkCancelHelpButtons.Cancel Then
            RemoveHandler btCancel.Click, AddressOf btCancel_Click
        End If
        If (bt And OkCancelHelpButtons.Help) = OkCancelHelpButtons.Help Then
            RemoveHandler btAjuda.Click, AddressOf btAjuda_Click
        End If
    End Sub

    Public Event BtOKClick As EventHandler(Of EventArgs)
    Public Event BtCancelClick As EventHandler(Of EventArgs)
    Public Event BtHelpClick As EventHandler(Of EventArgs)

    ''' <summary>
    ''' These raisers are never removed, so BtHelpClick, BtOKClick and BtCancelClick fire whether or
    ''' not the defaults are attached.
    ''' </summary>
    Private Sub btAjudaRaise(sender As Object, e As EventArgs) Handles btAjuda.Click
        RaiseEvent BtHelpClick(sender, e)
    End Sub

    Private Sub btOkRaise(sender As Object, e As EventArgs) Handles btOk.Click
        RaiseEvent BtOKClick(sender, e)
    End Sub

    Private Sub btCancelRaise(sender As Object, e As EventArgs) Handles btCancel.Click
        RaiseEvent BtCancelClick(sender, e)
    End Sub

    Public Property Topico As String
    Public Property HELPFILE As String

    Private _progid As String
    Public Property Progid As String
        Get
            Return _progid
        End Get
        Set(n As String)
            _progid = n
            ' An empty id leaves btFace.Url unchanged; otherwise the id is appended to
            ' GERAL.SERVER.
            If _progid <> "" Then
                btFace.Url = GERAL.SERVER & n
            End If
        End Set
    End Property
    <Localizable(True)> _
    Public Property Descrição As String
        Get
            Return btFace.Descrição
        End Get
        Set(n As String)
            btFace.Descrição = n
        End Set
    End Property

End Class
