''' <summary>
''' Configures the inherited EB209e report for support measures validated by the EMAEI. It keeps
''' only decided measures, lists them per subject, and shows student and guardian signatures but not
''' the signaler's.
''' </summary>
Public Class EB209i
    Inherits EB209e

    Public Sub New()
        ' Delegates with process id 0.
        Me.New(0)
    End Sub

    Public Sub New(idProcesso As Integer)
        MyBase.New(idProcesso)
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB209i")
        TituloRelatorio = "Medidas de suporte à aprendizagem e à inclusão"
        ButtonToolTip = TituloRelatorio & " (validadas/aprovadas pela EMAEI)"
        MostraAssinaturaAlunoEE = True
        CabecalhoAssinaturas = "Tomada de conhecimento"
        TituloMedidas = "Medidas aplicadas e a aplicar"
        ApenasMedidasDecididas = True
        MedidasPorDisciplina = True
        MostraAssinaturaSinalizador = False
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Overrides Sub PrintComunicacoesImplementation(send As Boolean, idAluno As Integer, dtoR As DTOReport, Optional assinaturaAluno As Boolean = False, Optional assinaturaEE As Boolean = False)
        ' Ignores the caller's signature options and always requests both the student and the
        ' guardian signatures.
        MyBase.PrintComunicacoesImplementation(send, idAluno, dtoR, True, True)
    End Sub

End Class
