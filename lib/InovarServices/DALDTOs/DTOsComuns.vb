Namespace InovarServices.DALDTOs

    Partial Public Class DTOCodigoPostal
        ''' <summary>
        ''' These strings have no initialiser, so a postal code read before it is filled has Nothing
        ''' in CP4, CP3 and Localidade.
        ''' </summary>
        Public Property Id As Integer
        Public Property CP4 As String
        Public Property CP3 As String
        Public Property Localidade As String
    End Class

End Namespace

Namespace InovarServices.DALDTOs

    Partial Public Class DTOTurmas
        ''' <summary>
        ''' Unlike most DTOs in this namespace, these strings start as Nothing, so NomeTurma and
        ''' AnoEscolar can be Nothing when the object is not built through the full constructor.
        ''' </summary>
        Public Property PK_Turma As Integer
        Public Property NomeTurma As String
        Public Property FK_Ano As Integer
        Public Property AnoLectivo As Integer
        Public Property FK_EscolaAgrupamento As Integer
        Public Property FK_NivelEnsino As Integer
        Public Property AnoEscolar As String
        Public Property NomeAnoEscolarFinal As String
        Public Property NomeEscola As String
        Public Property AppItem_ As InovarMais.Core.Shared.AppItem
        Public Property ModalidadeEnsino_ As ModalidadeDeEnsino

        ''' <summary>The class name followed by its school year, as "A (7º ano)".</summary>
        Public ReadOnly Property NomeTurmaComNomeAnoEscolar As String
            Get
                ' A Nothing or empty AnoEscolar returns only NomeTurma, with no empty "()"; if
                ' NomeTurma is Nothing too, the result is Nothing.
                If String.IsNullOrEmpty(AnoEscolar) Then Return NomeTurma
                Return String.Format("{0} ({1})", NomeTurma, AnoEscolar)
            End Get
        End Property

        ''' <summary>The school year followed by the class name, as "7º ano - A".</summary>
        Public Function GetNomeTurmaComAno() As String
            ' This uses the same empty-year rule as NomeTurmaComNomeAnoEscolar. For "A" with an
            ' empty AnoEscolar, it returns "A" rather than " - A".
            If String.IsNullOrEmpty(AnoEscolar) Then Return NomeTurma
            Return String.Format("{0} - {1}", AnoEscolar, NomeTurma)
        End Function
    End Class

    Partial Public Class DTOTempoLectivoTurma
        ''' <summary>
        ''' Tempo is text here, but DTOTempoLectivoSimples holds it as an Integer, so code moving
        ''' between the two must convert it.
        ''' </summary>
        Public Property PK_TempoLectivoTurma As Integer
        Public Property Tempo As String
        Public Property HoraInicio As String
        Public Property HoraTermo As String
    End Class

    Partial Public Class DTOCalendarioMomento
        Public Property Pk_CalendarioMomento As Integer
        Public Property Designacao As String
    End Class

End Namespace

Namespace InovarServices.DALDTOs

    Partial Public Class DTOAnoLectivo
        Public Property FK_Escola As Integer
        Public Property Ano As Integer
        Public Property AnoLectivoX As String
        Public Property PeriodoActivo As Integer

        ''' <summary>
        ''' Declaring the parameterised constructor removes VB's implicit one, so this empty
        ''' constructor keeps New DTOAnoLectivo() and object initialisers working.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>A school year with its texts and flags, as the year creation passes them.</summary>
        Public Sub New(fkEscola As Integer, ano As Integer, anoLectivoX As String, periodoActivo As Integer,
                       ParamArray outros() As Object)
            Me.FK_Escola = fkEscola
            Me.Ano = ano
            Me.AnoLectivoX = anoLectivoX
            Me.PeriodoActivo = periodoActivo
        End Sub
    End Class

    Partial Public Class DTOProfessor
        Public Property PK_Professor As Integer
        Public Property Nome As String
        Public Property NomeReduzido As String
        Public Property FK_Utilizador As Integer
        ''' <summary>
        ''' Only these two strings start as empty. Nome and NomeReduzido can still be Nothing.
        ''' </summary>
        Public Property NumeroContribuinte As String = ""
        Public Property NumID As String = ""
    End Class

    Partial Public Class DTOProfessoresDaDisciplina
        ''' <summary>
        ''' Each entry pairs a teacher key with the teacher's name and a subject key with the
        ''' subject's name. A teacher with several subjects appears once per subject.
        ''' </summary>
        Public Property FK_Professor As Integer
        Public Property Professor As String
        Public Property FK_Disciplina As Integer
        Public Property Disciplina As String
    End Class

    Partial Public Class DTOLogotiposRelatoriosByte
        ''' <summary>
        ''' Each of the three logos has its image bytes, a position text and a print flag. The byte
        ''' arrays start as Nothing while the positions start empty, so an absent logo still has a
        ''' position of "".
        ''' </summary>
        Public Property Logotipo_Escola As Byte()
        Public Property LogotipoEscola_Posicao As String = ""
        Public Property LogotipoEscolaNaImpressao As Boolean
        Public Property Logotipo_ME As Byte()
        Public Property Logotipo_ME_Posicao As String = ""
        Public Property LogotipoMinisterioNaImpressao As Boolean
        Public Property Logotipo_FundoSocialEuropeu As Byte()
        Public Property Logotipo_FundoSocialEuropeu_Posicao As String = ""
        Public Property LogotipoFundoSocialEuropeuNaImpressao As Boolean
    End Class

    Partial Public Class DTODiretorTurmaSecretario
        ''' <summary>
        ''' Both names start as Nothing rather than empty, so callers that concatenate or print them
        ''' need a null check.
        ''' </summary>
        Public Property diretorTurmaNome As String
        Public Property secretarioNome As String
    End Class

End Namespace
