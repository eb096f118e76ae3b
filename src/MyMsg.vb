' Gathers the program's pop-up dialogs behind shared overload families: plain warnings, yes/no
' questions, two-option choices, combo pickers, date and code entry, captions, error listings and
' countdowns. Most overloads only fill in defaults and forward to one full overload per family.
' The defaults are the SUBJECT title, the W_WIDTH by W_HEIGHT size and Nothing for absent
' callbacks. The full overload creates a fresh form, wires the callbacks and shows it. Every
' member is a Sub, so callers get results only through the Action delegates they pass, which are
' attached to the form's events or properties before it is shown. The Action(Of Object) variants
' pair each callback with an argument captured in a lambda, and MyMsg(Of Ty) repeats the combo and
' print-question paths for typed items while reusing MyMsg's constants.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Common.Enums
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Forms
Imports System.ComponentModel
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.StringExt

''' <summary>
''' Holds no state of its own; each full overload builds a new form with New, so two calls never
''' share a dialog instance.
''' </summary>
Public Class MyMsg

    ''' <summary>
    ''' Each member carries its display text in a Description attribute. The W and YN overloads that
    ''' take this enum turn a member into text through GetDescription before showing it, so editing
    ''' an attribute changes the wording wherever that member is used.
    ''' </summary>
    Public Enum MyWarnings
        <Description("Não selecionou a turma.")>
        NaoSelecionouATurma
        <Description("Não selecionou o(a) aluno(a).")>
        NaoSelecionouOAluno
        <Description("Não existem registos para imprimir.")>
        NaoExistemRegistosParaImprimir
        <Description("Dados gravados com sucesso.")>
        DadosGravadosComSucesso
        ''' <summary>
        ''' Only this member holds a {0} placeholder, so it belongs with the W overload that takes
        ''' args. There String.Format fills it: args "12" gives "Foram importados 12 registo(s) com
        ''' sucesso.". Through the plain enum overload the braces appear as written.
        ''' </summary>
        <Description("Foram importados {0} registo(s) com sucesso.")>
        ForamImportadosXRegistosComSucesso
        <Description("Ainda não existe informação sobre o estágio deste(a) aluno(a).")>
        FaltaDeInformacaoSobreEstagioDoAluno
        <Description("Aplicar alterações em todas as turmas do mesmo nível?")>
        AplicarAlteracoesTurmasMesmoNivel
        <Description("Não selecionou o(a) docente.")>
        NaoSelecionouODocente
        <Description("Não selecionou a empresa.")>
        NaoSelecionouAEmpresa
        <Description("Não selecionou a protocolo.")>
        NaoSelecionouOProtocolo
        <Description("Não selecionou a disciplina.")>
        NaoSelecionouADisciplina
        <Description("O relatório só está disponível para o 3.º período.")>
        ORelatorioSoEstaDisponivelParaO3oPeriodo
        <Description("Não selecionou o exame.")>
        NaoSelecionouOExame
        <Description("Não selecionou o curso.")>
        NaoSelecionouOCurso
    End Enum

    ''' <summary>
    ''' Default title for every family except two. The single-string Print overloads use "ERROS"
    ''' instead, and Timer always takes its title from the caller.
    ''' </summary>
    Public Const SUBJECT As String = "AVISO"
    ''' <summary>
    ''' Default width, paired with W_HEIGHT, used when an overload takes no size. The Timer, Date,
    ''' Input, L, Op, Print and PrintYN forms never receive a size from this class.
    ''' </summary>
    Public Const W_WIDTH As Integer = 320
    Public Const W_HEIGHT As Integer = 205

#Region "W"
    ''' <summary>
    ''' Overloads in this region differ only in which of title, close callback, size or body shape
    ''' they take. Each ends in the five-argument W, with SUBJECT, Nothing, W_WIDTH and W_HEIGHT
    ''' filling the gaps; W(body, subject) and W(body, closed) are told apart only by String versus
    ''' Action.
    ''' </summary>
    Public Shared Sub W(ByVal body As String, ByVal subject As String)
        W(body, subject, Nothing, W_WIDTH, W_HEIGHT)
    End Sub
    Public Shared Sub W(ByVal body As String, ByVal closed As Action)
        W(body, SUBJECT, closed, W_WIDTH, W_HEIGHT)
    End Sub
    Public Shared Sub W(ByVal body As String)
        W(body, SUBJECT, Nothing, W_WIDTH, W_HEIGHT)
    End Sub
    Public Shared Sub W(ByVal body As String, width As Integer, height As Integer)
        W(body, SUBJECT, Nothing, width, height)
    End Sub
    ''' <summary>
    ''' The enum text is shown as is, with no String.Format pass, so placeholders stay literal.
    ''' </summary>
    Public Shared Sub W(ByVal body As MyWarnings)
        W(body.GetDescription(), SUBJECT, Nothing, W_WIDTH, W_HEIGHT)
    End Sub
    ''' <summary>
    ''' args fills the Description placeholders through String.Format. If the text names a higher
    ''' index than args supplies, String.Format throws FormatException; extra args are ignored.
    ''' </summary>
    Public Shared Sub W(ByVal body As MyWarnings, ByVal ParamArray args As String())
        W(String.Format(body.GetDescription(), args), SUBJECT, Nothing, W_WIDTH, W_HEIGHT)
    End Sub
    ''' <summary>
    ''' Items are joined with separator, vbCrLf by default, so {"a","b"} shows a and b on two lines.
    ''' An empty sequence still opens a box with an empty body, because the full W never checks the
    ''' text.
    ''' </summary>
    Public Shared Sub W(ByVal body As IEnumerable(Of String), Optional separator As String = vbCrLf)
        W(String.Join(separator, body), SUBJECT, Nothing, W_WIDTH, W_HEIGHT)
    End Sub
    Public Shared Sub W(ByVal body As IEnumerable(Of String), ByVal closed As Action, Optional separator As String = vbCrLf)
        W(String.Join(separator, body), SUBJECT, closed, W_WIDTH, W_HEIGHT)
    End Sub
    Public Shared Sub W(ByVal body As String, ByVal subject As String, ByVal closed As Action)
        W(body, subject, closed, W_WIDTH, W_HEIGHT)
    End Sub
    ''' <summary>
    ''' Full overload: builds a MyOwnMessageBox, sets text, title, height and width, hooks the
    ''' optional close callback, then calls ShowDialog.
    ''' </summary>
    Public Shared Sub W(ByVal body As String, ByVal subject As String, ByVal closed As Action, width As Integer, height As Integer)
        With New MyOwnMessageBox()
            .SetMessage(body)
            .SetTitle(subject)
            .Height = height
            .Width = width
            ' The closed callback is attached to FormClosed and ignores sender and event args, so
            ' it runs whichever way the box is closed. It is attached before ShowDialog, so no
            ' close can happen before it is in place.
            If closed IsNot Nothing Then AddHandler .FormClosed, Sub(sender As Object, e As FormClosedEventArgs) closed()
            .ShowDialog()
        End With
    End Sub
#End Region

#Region "Combo"
    ''' <summary>
    ''' Defaults the field names to "Key" and "Value", so data must contain columns with exactly
    ''' those names. By the argument order of the full overload, Key is the display field and Value
    ''' the value field.
    ''' </summary>
    Public Shared Sub Combo(ByVal body As String, ByVal data As DataTable, ByVal SelectedItem As Action(Of DataRowView))
        Combo(body, SUBJECT, data, "Key", "Value", SelectedItem, W_WIDTH, W_HEIGHT, Nothing)
    End Sub
    Public Shared Sub Combo(ByVal body As String, ByVal data As DataTable, ByVal DisplayField As String, ByVal ValueField As String, ByVal SelectedItem As Action(Of DataRowView))
        Combo(body, SUBJECT, data, DisplayField, ValueField, SelectedItem, W_WIDTH, W_HEIGHT, Nothing)
    End Sub
    Public Shared Sub Combo(ByVal body As String, ByVal subject As String, ByVal data As DataTable, ByVal DisplayField As String, ByVal ValueField As String, ByVal SelectedItem As Action(Of DataRowView))
        Combo(body, subject, data, DisplayField, ValueField, SelectedItem, W_WIDTH, W_HEIGHT, Nothing)
    End Sub
    ''' <summary>
    ''' Full overload. When objForm is given it is passed to ShowDialog as the owner; every shorter
    ''' overload passes Nothing, so they always use the ownerless ShowDialog.
    ''' </summary>
    Public Shared Sub Combo(ByVal body As String, ByVal subject As String, ByVal data As DataTable, ByVal DisplayField As String, ByVal ValueField As String, ByVal SelectedItem As Action(Of DataRowView), width As Integer, height As Integer, objForm As Form)
        With New JEscolheComboGenericaDT()
            .Width = width
            .Height = height
            .PopulateForm(subject, body)
            ' The chosen row reaches the caller only through this callback. It is assigned before
            ' PreencheCombo runs, so the form already holds it when the list is filled.
            .OnEscolheuItem = SelectedItem
            .PreencheCombo(data, DisplayField, ValueField)
            If objForm Is Nothing Then
                .ShowDialog()
            Else
                .ShowDialog(objForm)
            End If
        End With
    End Sub
#End Region

#Region "Date"
    ''' <summary>
    ''' Passes isForced as True and prefills the form with the current date as produced by
    ''' To_ddmmyyyy_ZeroPadded.
    ''' </summary>
    Public Shared Sub [Date](ByVal action As Action(Of String))
        [Date](True, Now().To_ddmmyyyy_ZeroPadded(), action)
    End Sub
    Public Shared Sub [Date](ByVal isForced As Boolean, ByVal action As Action(Of String))
        [Date](isForced, Now().To_ddmmyyyy_ZeroPadded(), action)
    End Sub
    ''' <summary>
    ''' The default string is handed unchanged to PopulateForm, so it must already be in the format
    ''' the form expects. The shorter overloads compute it from Now at call time, not once per
    ''' session.
    ''' </summary>
    Public Shared Sub [Date](ByVal isForced As Boolean, ByVal [default] As String, ByVal action As Action(Of String))
        With New JInsereData()
            ' A Nothing action leaves NovaData unassigned instead of building a delegate over a
            ' null instance; the form still opens.
            If (action IsNot Nothing) Then
                ' A new Action(Of String) is built over action.Invoke, bound to the instance
                ' passed into this call.
                .NovaData = New Action(Of String)(AddressOf action.Invoke)
            End If
            .PopulateForm(isForced, [default])
            .ShowDialog()
        End With
    End Sub
#End Region

#Region "Input"
    ''' <summary>
    ''' The submitted text reaches the caller only through CodigoSubmetido. The form is shown with
    ''' ShowPopup rather than ShowDialog, and the Using block disposes it as soon as ShowPopup
    ''' returns.
    ''' </summary>
    Public Shared Sub Input(ByVal body As String, ByVal submited As Action(Of String))
        Using m = New JInput
            m.CodigoSubmetido = New Action(Of String)(AddressOf submited.Invoke)
            m.ShowPopup()
        End Using
    End Sub
#End Region

#Region "Legenda"
    ''' <summary>
    ''' Caption overloads forward to the three-argument L. When no lifetime is given they pass
    ''' JLegenda.Time.None, and they pass no close callback unless one is supplied.
    ''' </summary>
    Public Shared Sub L(ByVal body As String)
        L(body, Nothing, JLegenda.Time.None)
    End Sub
    Public Shared Sub L(ByVal body As String, ByVal lifeTime As JLegenda.Time)
        L(body, Nothing, lifeTime)
    End Sub
    ''' <summary>
    ''' Same joining as W: items separated by separator, vbCrLf by default.
    ''' </summary>
    Public Shared Sub L(ByVal body As IEnumerable(Of String), Optional separator As String = vbCrLf)
        L(String.Join(separator, body), Nothing, JLegenda.Time.None)
    End Sub
    Public Shared Sub L(ByVal body As IEnumerable(Of String), ByVal closed As Action, Optional separator As String = vbCrLf)
        L(String.Join(separator, body), closed, JLegenda.Time.None)
    End Sub
    ''' <summary>
    ''' Like Input, this form lives in a Using block, so it is disposed once ShowPopup returns. The
    ''' FormClosed handler is attached before SetMessage and ShowPopup, so it is in place before the
    ''' caption appears.
    ''' </summary>
    Public Shared Sub L(ByVal body As String, ByVal closed As Action, ByVal lifeTime As JLegenda.Time)
        Using m = New JLegenda
            If closed IsNot Nothing Then AddHandler m.FormClosed, Sub(sender As Object, e As FormClosedEventArgs) closed()
            m.SetMessage(body, lifeTime)
            m.ShowPopup()
        End Using
    End Sub
#End Region

#Region "OP"
    ''' <summary>
    ''' opOne and opTwo are the two option texts passed to PopulateForm. one runs on OpcaoUm and two
    ''' on OpcaoDois, and a Nothing action simply leaves that event without a handler.
    ''' </summary>
    Public Shared Sub Op(ByVal body As String, ByVal opOne As String, ByVal opTwo As String, ByVal one As Action, ByVal two As Action)
        Op(body, SUBJECT, opOne, opTwo, one, two)
    End Sub
    Public Shared Sub Op(ByVal body As String, ByVal subject As String, ByVal opOne As String, ByVal opTwo As String, ByVal one As Action, ByVal two As Action)
        ' Handlers are attached before PopulateForm and ShowDialog, so they are in place before
        ' the form can raise either event.
        With New JEscolheUmaDeDuasOpcoes()
            If one IsNot Nothing Then AddHandler .OpcaoUm, New JEscolheUmaDeDuasOpcoes.OpcaoUmEventHandler(AddressOf one.Invoke)
            If two IsNot Nothing Then AddHandler .OpcaoDois, New JEscolheUmaDeDuasOpcoes.OpcaoDoisEventHandler(AddressOf two.Invoke)
            .PopulateForm(subject, body, opOne, opTwo)
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Same flow as Op, but on JEscolheUmaDeDuasOpcoesExtended and with that form's own handler
    ''' delegate types; the two families cannot share handler objects.
    ''' </summary>
    Public Shared Sub OpExtended(ByVal body As String, ByVal opOne As String, ByVal opTwo As String, ByVal one As Action, ByVal two As Action)
        OpExtended(body, SUBJECT, opOne, opTwo, one, two)
    End Sub
    Public Shared Sub OpExtended(ByVal body As String, ByVal subject As String, ByVal opOne As String, ByVal opTwo As String, ByVal one As Action, ByVal two As Action)
        With New JEscolheUmaDeDuasOpcoesExtended()
            If one IsNot Nothing Then AddHandler .OpcaoUm, New JEscolheUmaDeDuasOpcoesExtended.OpcaoUmEventHandler(AddressOf one.Invoke)
            If two IsNot Nothing Then AddHandler .OpcaoDois, New JEscolheUmaDeDuasOpcoesExtended.OpcaoDoisEventHandler(AddressOf two.Invoke)
            .PopulateForm(subject, body, opOne, opTwo)
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Forwards with SUBJECT as the title; each callback travels with its own argument.
    ''' </summary>
    Public Shared Sub Op(ByVal body As String, ByVal opOne As String, ByVal opTwo As String, ByVal one As Action(Of Object), one_param As Object, ByVal two As Action(Of Object), two_param As Object)
        Op(body, SUBJECT, opOne, opTwo, one, one_param, two, two_param)
    End Sub
    'Para dar suporte a metodos padrão Action(Of Object)
    Public Shared Sub Op(ByVal body As String, ByVal subject As String, ByVal opOne As String, ByVal opTwo As String, ByVal one As Action(Of Object), one_param As Object, ByVal two As Action(Of Object), two_param As Object)
        With New JEscolheUmaDeDuasOpcoes()
            ' Each lambda captures its own parameter, so when the event fires, one receives the
            ' one_param object passed to this call and two receives two_param.
            If one IsNot Nothing Then AddHandler .OpcaoUm, New JEscolheUmaDeDuasOpcoes.OpcaoUmEventHandler(Sub() one.Invoke(one_param))
            If two IsNot Nothing Then AddHandler .OpcaoDois, New JEscolheUmaDeDuasOpcoes.OpcaoDoisEventHandler(Sub() two.Invoke(two_param))
            .PopulateForm(subject, body, opOne, opTwo)
            .ShowDialog()
        End With
    End Sub
#End Region

#Region "PRINT"
    ''' <summary>
    ''' Lines are joined with vbCrLf and shown under the "ERROS" title through the single-string
    ''' Print.
    ''' </summary>
    Public Shared Sub Print(ByVal body As IEnumerable(Of String))
        Print(String.Join(vbCrLf, body))
    End Sub
    Public Shared Sub Print(ByVal body As String)
        Print(body, "ERROS")
    End Sub
    Public Shared Sub Print(ByVal body As String, ByVal subject As String)
        ' The NullOrEmpty guard skips the dialog entirely. Callers can therefore pass an
        ' accumulated error text unconditionally and see a window only when it has content.
        If Not NullOrEmpty(body) Then
            ' Title and the Erro text are set first, then PopulateForm, then ShowDialog;
            ' PopulateForm runs after Erro has been assigned.
            With New JErrosProgressBar
                .SetTitulo(subject)
                .Erro = body
                .PopulateForm()
                .ShowDialog()
            End With
        End If
    End Sub

    ''' <summary>
    ''' This variant fills the form with PopulateFormForceDownload instead of PopulateForm, and
    ''' calls it after ShowDialog rather than before.
    ''' </summary>
    Public Shared Sub Print(ByVal body As String, ByVal subject As String, forceDownload As Boolean)
        If Not NullOrEmpty(body) Then
            With New JErrosProgressBar
                .SetTitulo(subject)
                .Erro = body
                .ShowDialog()
                .PopulateFormForceDownload()
            End With
        End If
    End Sub
#End Region

#Region "PrintWithYesOrNo"
    ''' <summary>
    ''' Both short overloads use SUBJECT; this one passes Nothing for no.
    ''' </summary>
    Public Shared Sub PrintYN(ByVal body As String, ByVal yes As Action)
        PrintYN(body, SUBJECT, yes, Nothing)
    End Sub
    Public Shared Sub PrintYN(ByVal body As String, ByVal yes As Action, no As Action)
        PrintYN(body, SUBJECT, yes, no)
    End Sub
    ''' <summary>
    ''' An empty or null body means no dialog, so neither callback runs. Otherwise yes and no are
    ''' handed to AddHandlerTo on the MyPrintYN.UI form before ShowDialog.
    ''' </summary>
    Public Shared Sub PrintYN(ByVal body As String, ByVal subject As String, ByVal yes As Action, no As Action)
        If Not NullOrEmpty(body) Then
            With New MyPrintYN.UI(subject)
                .PopulateForm(body)
                .AddHandlerTo(yes, no)
                .ShowDialog()
            End With
        End If
    End Sub
#End Region

#Region "Timer"
    ''' <summary>
    ''' Each Timer overload fills in 30 when it has no duration, False when it has no
    ''' showCloseButton and Nothing when it has no cancel. The plain-Action overloads end in the
    ''' five-argument full overload, the Action(Of Object) ones in the seven-argument one.
    ''' </summary>
    Public Shared Sub Timer(ByVal subject As String, ByVal timeOver As Action)
        Timer(30, subject, False, timeOver, Nothing)
    End Sub
    Public Shared Sub Timer(ByVal subject As String, showCloseButton As Boolean, ByVal timeOver As Action)
        Timer(30, subject, showCloseButton, timeOver, Nothing)
    End Sub
    Public Shared Sub Timer(ByVal subject As String, ByVal timeOver As Action, ByVal cancel As Action)
        Timer(30, subject, False, timeOver, cancel)
    End Sub
    Public Shared Sub Timer(ByVal subject As String, showCloseButton As Boolean, ByVal timeOver As Action, ByVal cancel As Action)
        Timer(30, subject, showCloseButton, timeOver, cancel)
    End Sub
    Public Shared Sub Timer(ByVal duration As Integer, ByVal subject As String, ByVal timeOver As Action)
        Timer(duration, subject, False, timeOver, Nothing)
    End Sub
    Public Shared Sub Timer(ByVal duration As Integer, ByVal subject As String, showCloseButton As Boolean, ByVal timeOver As Action)
        Timer(duration, subject, showCloseButton, timeOver, Nothing)
    End Sub
    Public Shared Sub Timer(ByVal duration As Integer, ByVal subject As String, ByVal timeOver As Action, cancel As Action)
        Timer(duration, subject, False, timeOver, cancel)
    End Sub
    ''' <summary>
    ''' Full overload. Unlike the other families it uses Show, not ShowDialog, and only then calls
    ''' StartCountDown with duration. Both handlers are attached before either call, so an early
    ''' expiry or cancel still reaches them.
    ''' </summary>
    Public Shared Sub Timer(ByVal duration As Integer, ByVal subject As String, showCloseButton As Boolean, ByVal timeOver As Action, ByVal cancel As Action)
        With New MyTimerBox
            ._TituloMensagem = subject
            ._MostraBotaoFechar = showCloseButton
            ' timeOver runs on the TimeOver event and cancel on Cancelou; a Nothing callback
            ' leaves that event unhandled.
            If timeOver IsNot Nothing Then AddHandler .TimeOver, New MyTimerBox.TimeOverEventHandler(AddressOf timeOver.Invoke)
            If cancel IsNot Nothing Then AddHandler .Cancelou, New MyTimerBox.CancelouEventHandler(AddressOf cancel.Invoke)
            .Show()
            .StartCountDown(duration)
        End With
    End Sub

    ''Para dar suporte a metodos padrão Action(Of Object), que sejam
    ''Invocados dentro do WE
    Public Shared Sub Timer(ByVal subject As String, ByVal timeOver As Action(Of Object))
        ' A missing timeOver_param or cancel_param is passed as Nothing, so a callback given
        ' without its argument receives Nothing when invoked.
        Timer(30, subject, False, timeOver, Nothing, Nothing, Nothing)
    End Sub

    Public Shared Sub Timer(ByVal subject As String, showCloseButton As Boolean, ByVal timeOver As Action(Of Object))
        Timer(30, subject, showCloseButton, timeOver, Nothing, Nothing, Nothing)
    End Sub

    Public Shared Sub Timer(ByVal subject As String, ByVal timeOver As Action(Of Object), timeOver_param As Object)
        Timer(30, subject, False, timeOver, timeOver_param, Nothing, Nothing)
    End Sub

    Public Shared Sub Timer(ByVal subject As String, showCloseButton As Boolean, ByVal timeOver As Action(Of Object), timeOver_param As Object)
        Timer(30, subject, showCloseButton, timeOver, timeOver_param, Nothing, Nothing)
    End Sub

    Public Shared Sub Timer(ByVal subject As String, ByVal timeOver As Action(Of Object), timeOver_param As Object, ByVal cancel As Action(Of Object))
        Timer(30, subject, False, timeOver, timeOver_param, cancel, Nothing)
    End Sub

    Public Shared Sub Timer(ByVal subject As String, showCloseButton As Boolean, ByVal timeOver As Action(Of Object), timeOver_param As Object, cancel As Action(Of Object))
        Timer(30, subject, showCloseButton, timeOver, timeOver_param, cancel, Nothing)
    End Sub

    Public Shared Sub Timer(ByVal subject As String, ByVal timeOver As Action(Of Object), timeOver_param As Object, ByVal cancel As Action(Of Object), cancel_param As Object)
        Timer(30, subject, False, timeOver, timeOver_param, cancel, cancel_param)
    End Sub

    Public Shared Sub Timer(ByVal subject As String, showCloseButton As Boolean, ByVal timeOver As Action(Of Object), timeOver_param As Object, cancel As Action(Of Object), cancel_param As Object)
        Timer(30, subject, showCloseButton, timeOver, timeOver_param, cancel, cancel_param)
    End Sub

    Public Shared Sub Timer(ByVal duration As Integer, ByVal subject As String, ByVal timeOver As Action(Of Object))
        Timer(duration, subject, False, timeOver, Nothing, Nothing, Nothing)
    End Sub

    Public Shared Sub Timer(ByVal duration As Integer, ByVal subject As String, showCloseButton As Boolean, ByVal timeOver As Action(Of Object))
        Timer(duration, subject, showCloseButton, timeOver, Nothing, Nothing, Nothing)
    End Sub

    Public Shared Sub Timer(ByVal duration As Integer, ByVal subject As String, ByVal timeOver As Action(Of Object), timeOver_param As Object)
        Timer(duration, subject, False, timeOver, timeOver_param, Nothing, Nothing)
    End Sub

    Public Shared Sub Timer(ByVal duration As Integer, ByVal subject As String, showCloseButton As Boolean, ByVal timeOver As Action(Of Object), timeOver_param As Object)
        Timer(duration, subject, showCloseButton, timeOver, timeOver_param, Nothing, Nothing)
    End Sub

    Public Shared Sub Timer(ByVal duration As Integer, ByVal subject As String, ByVal timeOver As Action(Of Object), timeOver_param As Object, ByVal cancel As Action(Of Object))
        Timer(duration, subject, False, timeOver, timeOver_param, cancel, Nothing)
    End Sub

    Public Shared Sub Timer(ByVal duration As Integer, ByVal subject As String, showCloseButton As Boolean, ByVal timeOver As Action(Of Object), timeOver_param As Object, cancel As Action(Of Object))
        Timer(duration, subject, showCloseButton, timeOver, timeOver_param, cancel, Nothing)
    End Sub

    Public Shared Sub Timer(ByVal duration As Integer, ByVal subject As String, ByVal timeOver As Action(Of Object), timeOver_param As Object, ByVal cancel As Action(Of Object), cancel_param As Object)
        Timer(duration, subject, False, timeOver, timeOver_param, cancel, cancel_param)
    End Sub

    ''' <summary>
    ''' Same order as the plain-Action full overload. When MyTimerBox raises TimeOver or Cancelou,
    ''' the lambdas hand the timeOver_param and cancel_param captured from this call to their
    ''' callbacks.
    ''' </summary>
    Public Shared Sub Timer(ByVal duration As Integer, ByVal subject As String, showCloseButton As Boolean, ByVal timeOver As Action(Of Object), timeOver_param As Object, cancel As Action(Of Object), cancel_param As Object)
        With New MyTimerBox
            ._TituloMensagem = subject
            ._MostraBotaoFechar = showCloseButton
            If timeOver IsNot Nothing Then AddHandler .TimeOver, New MyTimerBox.TimeOverEventHandler(Sub() timeOver.Invoke(timeOver_param))
            If cancel IsNot Nothing Then AddHandler .Cancelou, New MyTimerBox.CancelouEventHandler(Sub() cancel.Invoke(cancel_param))
            .Show()
            .StartCountDown(duration)
        End With
    End Sub
#End Region

#Region "YN"
    ''' <summary>
    ''' YN overloads map onto two full overloads, one for plain Action callbacks and one for
    ''' Action(Of Object) with arguments. A missing title, close-button flag, no callback or size
    ''' becomes SUBJECT, False, Nothing, W_WIDTH or W_HEIGHT.
    ''' </summary>
    Public Shared Sub YN(ByVal body As String, ByVal showCloseButton As Boolean, ByVal yes As Action, ByVal no As Action)
        YN(body, SUBJECT, showCloseButton, yes, no, W_WIDTH, W_HEIGHT)
    End Sub
    Public Shared Sub YN(ByVal body As String, ByVal subject As String, ByVal showCloseButton As Boolean, ByVal yes As Action)
        YN(body, subject, showCloseButton, yes, Nothing, W_WIDTH, W_HEIGHT)
    End Sub
    ''' <summary>
    ''' Differs from the (body, subject, yes) overload only by the Boolean in second place, which
    ''' sets the close-button flag and leaves the title at SUBJECT.
    ''' </summary>
    Public Shared Sub YN(ByVal body As String, ByVal showCloseButton As Boolean, ByVal yes As Action)
        YN(body, SUBJECT, showCloseButton, yes, Nothing, W_WIDTH, W_HEIGHT)
    End Sub
    Public Shared Sub YN(ByVal body As String, ByVal subject As String, ByVal yes As Action)
        YN(body, subject, False, yes, Nothing, W_WIDTH, W_HEIGHT)
    End Sub
    Public Shared Sub YN(ByVal body As String, ByVal subject As String, ByVal yes As Action, ByVal no As Action)
        YN(body, subject, False, yes, no, W_WIDTH, W_HEIGHT)
    End Sub
    Public Shared Sub YN(ByVal body As String, ByVal subject As String, ByVal yes As Action, ByVal no As Action, width As Integer, height As Integer)
        YN(body, subject, False, yes, no, width, height)
    End Sub
    Public Shared Sub YN(ByVal body As String, ByVal yes As Action, ByVal no As Action)
        YN(body, SUBJECT, False, yes, no, W_WIDTH, W_HEIGHT)
    End Sub
    Public Shared Sub YN(ByVal body As String, ByVal yes As Action)
        YN(body, SUBJECT, False, yes, Nothing, W_WIDTH, W_HEIGHT)
    End Sub
    Public Shared Sub YN(ByVal body As String, ByVal yes As Action, width As Integer, height As Integer)
        YN(body, SUBJECT, False, yes, Nothing, width, height)
    End Sub
    ''' <summary>
    ''' The enum body becomes text through GetDescription; no YN overload formats placeholders, so
    ''' members with {0} show it literally here.
    ''' </summary>
    Public Shared Sub YN(ByVal body As MyWarnings, ByVal yes As Action)
        YN(body.GetDescription(), SUBJECT, False, yes, Nothing, W_WIDTH, W_HEIGHT)
    End Sub
    Public Shared Sub YN(ByVal body As String, ByVal subject As String, ByVal showCloseButton As Boolean, ByVal yes As Action, ByVal no As Action)
        YN(body, subject, showCloseButton, yes, no, W_WIDTH, W_HEIGHT)
    End Sub
    ''' <summary>
    ''' Full overload. Message, title and close-button flag go into fields of MyYesOrNoMessageBox,
    ''' then the size and handlers are set, all before ShowDialog.
    ''' </summary>
    Public Shared Sub YN(ByVal body As String, ByVal subject As String, ByVal showCloseButton As Boolean, ByVal yes As Action, ByVal no As Action, width As Integer, height As Integer)
        With New MyYesOrNoMessageBox
            ._ConteudoMensagem = body
            ._TituloMensagem = subject
            ._MostraBotaoFechar = showCloseButton
            .Width = width
            .Height = height

            ' yes runs on BotaoSimClicked and no on BotaoNaoClicked. A Nothing callback leaves
            ' that button without a handler, so clicking it runs no caller code.
            If yes IsNot Nothing Then AddHandler .BotaoSimClicked, New MyYesOrNoMessageBox.BotaoSimClickedEventHandler(AddressOf yes.Invoke)
            If no IsNot Nothing Then AddHandler .BotaoNaoClicked, New MyYesOrNoMessageBox.BotaoNaoClickedEventHandler(AddressOf no.Invoke)

            .ShowDialog()
        End With
    End Sub

    ''Para dar suporte a metodos padrão Action(Of Object), que sejam
    ''Invocados dentro do WE
    Public Shared Sub YN(ByVal body As String, ByVal showCloseButton As Boolean, ByVal yes As Action(Of Object), yes_param As Object, ByVal no As Action(Of Object), no_param As Object)
        YN(body, SUBJECT, showCloseButton, yes, yes_param, no, no_param, W_WIDTH, W_HEIGHT)
    End Sub

    Public Shared Sub YN(ByVal body As String, ByVal subject As String, ByVal showCloseButton As Boolean, ByVal yes As Action(Of Object), yes_param As Object)
        YN(body, subject, showCloseButton, yes, yes_param, Nothing, Nothing, W_WIDTH, W_HEIGHT)
    End Sub

    Public Shared Sub YN(ByVal body As String, ByVal showCloseButton As Boolean, ByVal yes As Action(Of Object), yes_param As Object)
        YN(body, SUBJECT, showCloseButton, yes, yes_param, Nothing, Nothing, W_WIDTH, W_HEIGHT)
    End Sub

    Public Shared Sub YN(ByVal body As String, ByVal subject As String, ByVal yes As Action(Of Object), yes_param As Object)
        YN(body, subject, False, yes, yes_param, Nothing, Nothing, W_WIDTH, W_HEIGHT)
    End Sub

    Public Shared Sub YN(ByVal body As String, ByVal yes As Action(Of Object), yes_param As Object, ByVal no As Action(Of Object), no_param As Object)
        YN(body, SUBJECT, False, yes, yes_param, no, no_param, W_WIDTH, W_HEIGHT)
    End Sub

    ''' <summary>
    ''' no is given without an argument here, so it receives Nothing when invoked.
    ''' </summary>
    Public Shared Sub YN(ByVal body As String, ByVal yes As Action(Of Object), yes_param As Object, ByVal no As Action(Of Object))
        YN(body, SUBJECT, False, yes, yes_param, no, Nothing, W_WIDTH, W_HEIGHT)
    End Sub

    Public Shared Sub YN(ByVal body As String, ByVal yes As Action(Of Object), yes_param As Object)
        YN(body, SUBJECT, False, yes, yes_param, Nothing, Nothing, W_WIDTH, W_HEIGHT)
    End Sub

    Public Shared Sub YN(ByVal body As String, ByVal yes As Action(Of Object), yes_param As Object, width As Integer, height As Integer)
        YN(body, SUBJECT, False, yes, yes_param, Nothing, Nothing, width, height)
    End Sub

    Public Shared Sub YN(ByVal body As String, ByVal subject As String, ByVal showCloseButton As Boolean, ByVal yes As Action(Of Object), yes_param As Object, ByVal no As Action(Of Object), no_param As Object, width As Integer, height As Integer)
        With New MyYesOrNoMessageBox
            ._ConteudoMensagem = body
            ._TituloMensagem = subject
            ._MostraBotaoFechar = showCloseButton
            .Width = width
            .Height = height

            ' The lambdas pass the captured yes_param or no_param to their callbacks, so a method
            ' taking one Object parameter can serve as the handler.
            If yes IsNot Nothing Then AddHandler .BotaoSimClicked, New MyYesOrNoMessageBox.BotaoSimClickedEventHandler(Sub() yes.Invoke(yes_param))
            If no IsNot Nothing Then AddHandler .BotaoNaoClicked, New MyYesOrNoMessageBox.BotaoNaoClickedEventHandler(Sub() no.Invoke(no_param))

            .ShowDialog()
        End With
    End Sub
#End Region

End Class

''' <summary>
''' Typed counterpart of MyMsg. A sequence of Ty replaces the DataTable, callbacks receive a Ty, and
''' the title and size defaults come from MyMsg's constants.
''' </summary>
Public Class MyMsg(Of Ty)
    'Para dar suporte a metodos padrão Action(Of Ty)
    'Formulario de SELECAO tem de vir dentro do WE.
    Public Shared Sub Combo(ByVal body As String, ByVal data As IEnumerable(Of Ty), ByVal SelectedItem As Action(Of Ty))
        ' Same "Key" and "Value" defaults as the DataTable Combo, passed to PreencheCombo as the
        ' display and value field names.
        Combo(body, MyMsg.SUBJECT, data, "Key", "Value", SelectedItem, MyMsg.W_WIDTH, MyMsg.W_HEIGHT, Nothing)
    End Sub
    Public Shared Sub Combo(ByVal body As String, ByVal data As IEnumerable(Of Ty), ByVal DisplayField As String, ByVal ValueField As String, ByVal SelectedItem As Action(Of Ty))
        Combo(body, MyMsg.SUBJECT, data, DisplayField, ValueField, SelectedItem, MyMsg.W_WIDTH, MyMsg.W_HEIGHT, Nothing)
    End Sub
    Public Shared Sub Combo(ByVal body As String, ByVal subject As String, ByVal data As IEnumerable(Of Ty), ByVal DisplayField As String, ByVal ValueField As String, ByVal SelectedItem As Action(Of Ty))
        Combo(body, subject, data, DisplayField, ValueField, SelectedItem, MyMsg.W_WIDTH, MyMsg.W_HEIGHT, Nothing)
    End Sub
    ''' <summary>
    ''' Same order as MyMsg.Combo: size, PopulateForm, callback, filling, then ShowDialog with
    ''' objForm as owner when it is given.
    ''' </summary>
    Public Shared Sub Combo(ByVal body As String, ByVal subject As String, ByVal data As IEnumerable(Of Ty), ByVal DisplayField As String, ByVal ValueField As String, ByVal SelectedItem As Action(Of Ty), width As Integer, height As Integer, objForm As Form)
        With New EnsinoBasico.JEscolheComboGenerica(Of Ty)
            .Width = width
            .Height = height
            .PopulateForm(subject, body)
            .OnEscolheuItem = SelectedItem
            .PreencheCombo(data, DisplayField, ValueField)
            If objForm Is Nothing Then
                .ShowDialog()
            Else
                .ShowDialog(objForm)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Forwards with MyMsg.SUBJECT as the title.
    ''' </summary>
    Public Shared Sub PrintYN(ByVal body As String, ByVal yes As Action(Of Ty), ByVal yes_param As Ty)
        PrintYN(body, MyMsg.SUBJECT, yes, yes_param)
    End Sub
    Public Shared Sub PrintYN(ByVal body As String, ByVal subject As String, ByVal yes As Action(Of Ty), ByVal yes_param As Ty)
        ' With an empty body no dialog opens.
        If Not NullOrEmpty(body) Then
            With New MyPrintYN.UI(subject)
                .PopulateForm(body)
                ' yes is bound to yes_param in a lambda, and Nothing always goes in the no slot,
                ' so this overload offers no callback for a negative answer.
                .AddHandlerTo(Sub() yes.Invoke(yes_param), Nothing)
                .ShowDialog()
            End With
        End If
    End Sub
End Class
