Namespace InovarServices

    ''' <summary>The data of a student printed on the 9th-year certificate and diploma of the Azores.</summary>
    Partial Public Class CertificadoInfoAluno
        ''' <summary>
        ''' The string properties start as "", so a field the service cannot fill is printed empty
        ''' instead of failing.
        ''' </summary>
        Public Property IdAluno As Integer
        Public Property Aluno As String = ""
        Public Property Filiacao1 As String = ""
        Public Property Filiacao2 As String = ""
        ''' <summary>
        ''' This is set through Db.D, so an unknown date of birth arrives as Date.MinValue, not
        ''' Nothing.
        ''' </summary>
        Public Property DataNascimento As Date
        Public Property Fregesia As String = ""
        Public Property Concelho As String = ""
        Public Property NomeEscola As String = ""
        Public Property ConcelhoEscola As String = ""
        Public Property FregesiaEscola As String = ""
        ''' <summary>
        ''' This stays Nothing when neither the qualification nor a 9th-year enrolment gives a date.
        ''' </summary>
        Public Property DataConclusao As Date?
        Public Property Livro As String = ""
        Public Property Folha As String = ""
        ''' <summary>
        ''' This is the year of the diploma date; failing that, the year of DataConclusao; otherwise
        ''' "".
        ''' </summary>
        Public Property AnoLivro As String = ""
        ''' <summary>What the diploma gives access to (prosseguimento de estudos / qualificação).</summary>
        Public Property Possibilidade As String = ""
    End Class

End Namespace

Namespace InovarServices.DALDTOs

    ''' <summary>The data printed on the 9th-year diploma (model 0022).</summary>
    Partial Public Class DTOInfoToDiplomaMOD0022

        ''' <summary>A date as printed on the diploma: day, month (in words) and year.</summary>
        Partial Public Class DataCertificado
            Public Property Dia As String = ""
            Public Property Mes As String = ""
            Public Property Ano As String = ""

            Public Sub New()
            End Sub

            Public Sub New(dia As String, mes As String, ano As String)
                Me.Dia = dia
                Me.Mes = mes
                Me.Ano = ano
            End Sub
        End Class

        Public Property IdAluno As Integer
        Public Property NomeDiplomado As String = ""
        Public Property DataNascimento As Date?
        Public Property Filiacao1DiplomadoParte1 As String = ""
        Public Property Filiacao1DiplomadoParte2 As String = ""
        Public Property Filiacao2Diplomado As String = ""
        Public Property NaturalidadeFeguesiaDiplomado As String = ""
        Public Property NaturalidadeConcelhoDiplomadoParte1 As String = ""
        Public Property NaturalidadeConcelhoDiplomadoParte2 As String = ""
        Public Property NomeEscola As String = ""
        Public Property Livro As String = ""
        Public Property Folha As String = ""
        ''' <summary>
        ''' GetInfoToDiplomaMOD0022 fills this only when a conclusion date is known; otherwise it
        ''' stays Nothing.
        ''' </summary>
        Public Property DataDeConclusao As DataCertificado
        Public Property DataDoCertificado As DataCertificado
        Public Property LocalidadeDiploma As String = ""
        Public Property NomeAdministrativo As String = ""
        Public Property CargoAdministrativo As String = ""
        Public Property CargoCertificado As String = ""

        ''' <summary>The date of birth as printed, e.g. "5 de março de 2009"; "" when unknown.</summary>
        Public Function GetDataNascimentoEmString() As String
            If Not DataNascimento.HasValue Then Return ""
            Dim d = DataNascimento.Value
            ' The month name is lower-cased and the day is not padded. For example, 5 March 2009
            ' gives "5 de março de 2009".
            Return d.Day & " de " & GLOBAL_.UtilService.GetDicionarioMeses()(d.Month).ToLower() & " de " & d.Year
        End Function
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    ''' <summary>A point of a printed form, in points from the bottom-left corner of the page.</summary>
    Partial Public Class Ponto2D
        Public Property X As Single
        Public Property Y As Single

        Public Sub New()
        End Sub

        Public Sub New(x As Single, y As Single)
            Me.X = x
            Me.Y = y
        End Sub

        ''' <summary>The drawing Y (from the top) on a page of the height given.</summary>
        Public Function GetY(pageHeight As Single) As Single
            ' Y is measured from the bottom, so the drawing Y is the page height minus Y. For
            ' example, a page 842 high and Y = 780 give 62.
            Return pageHeight - Y
        End Function
    End Class

    ''' <summary>
    ''' The positions of the fields of a pre-printed form (table posicaoimpressao: model, field,
    ''' x, y); a field without a position is placed in a column down the page, in the order
    ''' of the fields.
    ''' </summary>
    Friend Module PosicoesImpressao
        ''' <summary>
        ''' Positions are keyed by the lower-cased field name. ToDictionary throws if one model has
        ''' two rows whose names match ignoring case.
        ''' </summary>
        Friend Sub Carrega(destino As Object, modelo As String)
            Dim pos = Db.Q("SELECT campo, x, y FROM posicaoimpressao WHERE modelo = @m", "m", modelo).Rows.Cast(Of DataRow)() _
                .ToDictionary(Function(r) Db.Str(r, "campo").ToLowerInvariant(), Function(r) New Ponto2D(Convert.ToSingle(r("x")), Convert.ToSingle(r("y"))))
            Dim n = 0
            ' Only writable Ponto2D properties are set, taken in metadata-token order and matched
            ' to the field names ignoring case. A property with no stored row gets (60, 780 -
            ' 24n). Here n counts every Ponto2D property before it, including those that have
            ' stored rows. For example, the third property (n = 2) without a row goes to (60,
            ' 732).
            For Each p In destino.GetType().GetProperties().Where(Function(x) x.PropertyType Is GetType(Ponto2D) AndAlso x.CanWrite).OrderBy(Function(x) x.MetadataToken)
                Dim k = p.Name.ToLowerInvariant()
                p.SetValue(destino, If(pos.ContainsKey(k), pos(k), New Ponto2D(60, 780 - 24 * n)))
                n += 1
            Next
        End Sub
    End Module

    ''' <summary>Positions of the fields of the 9th-year diploma (model 0022).</summary>
    Partial Public Class DiplomaMOD0022PrintHelper
        Public Property PosicaoNomeEscola As Ponto2D
        Public Property PosicaoNomeDiplomado As Ponto2D
        Public Property PosicaoDataNascimentoDiplomado As Ponto2D
        Public Property PosicaoFiliacao1DiplomadoParte1 As Ponto2D
        Public Property PosicaoFiliacao1DiplomadoParte2 As Ponto2D
        Public Property PosicaoFiliacao2Diplomado As Ponto2D
        Public Property PosicaoNaturalidadeFeguesiaDiplomado As Ponto2D
        Public Property PosicaoNaturalidadeConcelhoDiplomadoParte1 As Ponto2D
        Public Property PosicaoNaturalidadeConcelhoDiplomadoParte2 As Ponto2D
        Public Property PosicaoDataDeConclusaoDia As Ponto2D
        Public Property PosicaoDataDeConclusaoMes As Ponto2D
        Public Property PosicaoDataDeConclusaoAno As Ponto2D
        Public Property PosicaoLivro As Ponto2D
        Public Property PosicaoFolha As Ponto2D
        Public Property PosicaoLocalidadeDiploma As Ponto2D
        Public Property PosicaoDiaDataDiploma As Ponto2D
        Public Property PosicaoMesDataDiploma As Ponto2D
        Public Property PosicaoAnoDataDiploma As Ponto2D
        Public Property PosicaoNomeAdministrativo As Ponto2D
        Public Property PosicaoCargoAdministrativo As Ponto2D
        Public Property PosicaoCargoCertificadorDiploma As Ponto2D

        Public Sub New()
            ' The property names are the field names looked up for model "MOD0022". For example, a
            ' row with campo 'posicaolivro' sets PosicaoLivro.
            PosicoesImpressao.Carrega(Me, "MOD0022")
        End Sub
    End Class

    ''' <summary>Positions of the fields of the 9th-year certificate of the Azores.</summary>
    Partial Public Class CertificadoAcoresPrintHelper

        Partial Public Class Configuracao
            Public Property PosicaoNome As Ponto2D
            Public Property PosicaoNomeFiliacao1 As Ponto2D
            Public Property PosicaoNomeFiliacao2 As Ponto2D
            Public Property PosicaoDiaNascimento As Ponto2D
            Public Property PosicaoMesNascimento As Ponto2D
            Public Property PosicaoAnoNascimento As Ponto2D
            Public Property PosicaoNaturalidadeFeguesia As Ponto2D
            Public Property PosicaoNaturalidadeConcelho As Ponto2D
            Public Property PosicaoLocalEmissao As Ponto2D
            Public Property PosicaoDiaEmissao As Ponto2D
            Public Property PosicaoMesEmissao As Ponto2D
            Public Property PosicaoAnoEmissao As Ponto2D
        End Class

        ''' <summary>
        ''' The initializer runs before the constructor body, so Config already exists when Carrega
        ''' fills it.
        ''' </summary>
        Public Property Config As New Configuracao

        Public Sub New()
            PosicoesImpressao.Carrega(Config, "CERTIFICADOACORES")
        End Sub
    End Class

    ''' <summary>Positions of the fields of the 9th-year diploma of the Azores.</summary>
    Partial Public Class DiplomaAcoresPrintHelper

        Partial Public Class Configuracao
            Public Property PosicaoEscola As Ponto2D
            Public Property PosicaoConselhoEscola As Ponto2D
            Public Property PosicaoFeguesiaEscola As Ponto2D
            Public Property PosicaoNome As Ponto2D
            Public Property PosicaoNomeFiliacao1 As Ponto2D
            Public Property PosicaoNomeFiliacao2 As Ponto2D
            Public Property PosicaoDiaNascimento As Ponto2D
            Public Property PosicaoMesNascimento As Ponto2D
            Public Property PosicaoAnoNascimento As Ponto2D
            Public Property PosicaoNaturalidadeFeguesia As Ponto2D
            Public Property PosicaoNaturalidadeConselho As Ponto2D
            Public Property PosicaoDiaTermo As Ponto2D
            Public Property PosicaoMesTermo As Ponto2D
            Public Property PosicaoAnoTermo As Ponto2D
            Public Property PosicaoPosibilidade As Ponto2D
            Public Property PosicaoFolhaTermo As Ponto2D
            Public Property PosicaoAnoLivroTermo As Ponto2D
            Public Property PosicaoLocalEmissao As Ponto2D
            Public Property PosicaoDiaEmissao As Ponto2D
            Public Property PosicaoMesEmissao As Ponto2D
            Public Property PosicaoAnoEmissao As Ponto2D
        End Class

        Public Property Config As New Configuracao

        Public Sub New()
            PosicoesImpressao.Carrega(Config, "DIPLOMAACORES")
        End Sub
    End Class

    ''' <summary>The 9th-year diplomas and certificates: the student's identification and his 3rd-cycle qualification (habilitacoes3ciclocef).</summary>
    Partial Public Class DiplomasService

        ''' <summary>
        ''' The LEFT JOIN keeps students without a place of birth, and coalesce turns their text
        ''' columns into "". The municipality is found from the first four characters of the parish
        ''' code. The result is Nothing when the student id has no row.
        ''' </summary>
        Private Shared Function Identificacao(idAluno As Integer) As DataRow
            Dim dt = Db.Q("SELECT coalesce(i.nome, '') AS nome, i.nascimento, coalesce(i.pai, '') AS pai, coalesce(i.mae, '') AS mae, coalesce(f.freguesia, '') AS freguesia, " &
                          "coalesce((SELECT c.concelho FROM concelhos_misi c WHERE c.codigo = left(f.codigo, 4) LIMIT 1), '') AS concelho " &
                          "FROM identaluno i LEFT JOIN freguesias_misi f ON f.pk_freguesias_misi = i.id_naturalidade WHERE i.pk_identaluno = @a", "a", idAluno)
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
        End Function

        ''' <summary>The student's 3rd-cycle qualification: regular (habilitacoes3ciclo), CEF / professional-oriented (habilitacoes3ciclocef) or either (regular first).</summary>
        Private Shared Function Habilitacao(idAluno As Integer, profissionalizante As Boolean?) As DataRow
            ' This is the latest situation date among the student's enrolments with situation 4,
            ' in a year whose designation starts with the number 9. "9º ano" gives '9' and
            ' matches, while "10º ano" gives '10' and does not. The year comes from
            ' m.fk_anonaturma, or else from the class's fk_ano. It is used only when
            ' h.dataconclusao is NULL.
            Dim conclusao = "(SELECT max(m.datasituacaodamatricula) FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) " &
                            "WHERE m.fk_aluno = h.fk_aluno AND m.fk_situacaodamatricula = 4 AND substring(a.designacao FROM '^[0-9]+') = '9')"
            Dim regular = "SELECT h.livro, h.folha, h.datadiploma, coalesce(h.dataconclusao, " & conclusao & ") AS dataconclusao, coalesce(h.possibilidade, '') AS possibilidade, h.pk_habilitacoes3ciclo AS pk, 0 AS cef " &
                          "FROM habilitacoes3ciclo h WHERE h.fk_aluno = @a"
            Dim cef = "SELECT h.livro, h.folha, h.datadiploma, coalesce(h.dataconclusao, " & conclusao & ") AS dataconclusao, coalesce(h.possibilidade, '') AS possibilidade, h.pk_habilitacoes3ciclocef AS pk, 1 AS cef " &
                      "FROM habilitacoes3ciclocef h WHERE h.fk_aluno = @a"
            ' Nothing unions both tables, and ORDER BY cef puts the regular records (0) first,
            ' then the highest pk within each table. True reads only the CEF table, and False only
            ' the regular one. For example, with regular pk 10 and CEF pk 50, Nothing returns the
            ' regular pk 10.
            Dim sqlText = If(Not profissionalizante.HasValue, regular & " UNION ALL " & cef, If(profissionalizante.Value, cef, regular)) & " ORDER BY cef, pk DESC LIMIT 1"
            Dim dt = Db.Q(sqlText, "a", idAluno)
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
        End Function

        ''' <summary>
        ''' An unknown student gives an object holding only IdAluno and NomeEscola. A student
        ''' without a qualification keeps the identification, but the book fields stay "".
        ''' </summary>
        Private Shared Function Info(idAluno As Integer, nomeEscola As String, profissionalizante As Boolean?) As CertificadoInfoAluno
            Dim i = Identificacao(idAluno)
            Dim res As New CertificadoInfoAluno With {.IdAluno = idAluno, .NomeEscola = If(nomeEscola, "")}
            If i Is Nothing Then Return res
            res.Aluno = Db.Str(i, "nome") : res.Filiacao1 = Db.Str(i, "pai") : res.Filiacao2 = Db.Str(i, "mae")
            res.DataNascimento = Db.D(i, "nascimento") : res.Fregesia = Db.Str(i, "freguesia") : res.Concelho = Db.Str(i, "concelho")
            Dim h = Habilitacao(idAluno, profissionalizante)
            If h IsNot Nothing Then
                res.Livro = If(IsDBNull(h("livro")), "", CStr(h("livro"))) : res.Folha = If(IsDBNull(h("folha")), "", CStr(h("folha")))
                res.DataConclusao = Db.DN(h, "dataconclusao")
                ' Db.DN only tests whether datadiploma is present; Db.D then reads its year.
                res.AnoLivro = If(Db.DN(h, "datadiploma").HasValue, CStr(Db.D(h, "datadiploma").Year), If(res.DataConclusao.HasValue, CStr(res.DataConclusao.Value.Year), ""))
                res.Possibilidade = Db.Str(h, "possibilidade")
            End If
            Return res
        End Function

        ''' <summary>The student's data for the 9th-year certificate/diploma of the Azores.</summary>
        Public Function GetInfoToDiploma(idAluno As Integer, nomeEscola As String) As CertificadoInfoAluno
            ' False limits the lookup to the regular table (habilitacoes3ciclo).
            Return Info(idAluno, nomeEscola, False)
        End Function

        ''' <summary>As GetInfoToDiploma, for the professional-oriented 3rd cycle.</summary>
        Public Function GetInfoToDiplomaToProfissionalizante(idAluno As Integer, nomeEscola As String) As CertificadoInfoAluno
            ' True limits the lookup to habilitacoes3ciclocef.
            Return Info(idAluno, nomeEscola, True)
        End Function

        ''' <summary>The positions of the fields of the diploma model 0022.</summary>
        Public Function GetConfigImpressaoDiplomaMOD0022() As DiplomaMOD0022PrintHelper
            Return New DiplomaMOD0022PrintHelper()
        End Function

        ''' <summary>
        ''' The data of the diploma model 0022; Nothing when the student has no 3rd-cycle
        ''' qualification. Long names are split in two lines (at most 45 characters on the first).
        ''' </summary>
        Public Function GetInfoToDiplomaMOD0022(idAluno As Integer, nomeEscola As String) As DALDTOs.DTOInfoToDiplomaMOD0022
            ' Both tables are searched, regular first. Unlike Info, this returns Nothing when no
            ' qualification exists. If the identification is missing, it still returns the
            ' qualification data.
            Dim h = Habilitacao(idAluno, Nothing)
            If h Is Nothing Then Return Nothing
            Dim i = Identificacao(idAluno)
            Dim d As New DALDTOs.DTOInfoToDiplomaMOD0022 With {.IdAluno = idAluno, .NomeEscola = If(nomeEscola, "")}
            If i IsNot Nothing Then
                d.NomeDiplomado = Db.Str(i, "nome") : d.DataNascimento = Db.DN(i, "nascimento")
                ' The father's name is split at 45 characters and the municipality at 30. The
                ' mother's name and the parish are not split.
                Dim f1 = Divide(Db.Str(i, "pai"), 45)
                d.Filiacao1DiplomadoParte1 = f1(0) : d.Filiacao1DiplomadoParte2 = f1(1) : d.Filiacao2Diplomado = Db.Str(i, "mae")
                d.NaturalidadeFeguesiaDiplomado = Db.Str(i, "freguesia")
                Dim c = Divide(Db.Str(i, "concelho"), 30)
                d.NaturalidadeConcelhoDiplomadoParte1 = c(0) : d.NaturalidadeConcelhoDiplomadoParte2 = c(1)
            End If
            d.Livro = If(IsDBNull(h("livro")), "", CStr(h("livro"))) : d.Folha = If(IsDBNull(h("folha")), "", CStr(h("folha")))
            Dim dc = Db.DN(h, "dataconclusao")
            ' The month stays in title case (e.g. "Março"), unlike GetDataNascimentoEmString. The
            ' day is not zero-padded.
            If dc.HasValue Then d.DataDeConclusao = New DALDTOs.DTOInfoToDiplomaMOD0022.DataCertificado(CStr(dc.Value.Day), GLOBAL_.UtilService.GetDicionarioMeses()(dc.Value.Month), CStr(dc.Value.Year))
            Return d
        End Function

        ''' <summary>A text split at a space so that the first part has at most max characters.</summary>
        Private Shared Function Divide(texto As String, max As Integer) As String()
            ' The search for a space goes backward from index max itself, so the first part has at
            ' most max characters. For example, "Ana Maria Sousa" with max 10 cuts at index 9,
            ' giving "Ana Maria" and "Sousa". With no space before max, the cut is made at max,
            ' inside a word. The second part is never split further and may be longer than max.
            texto = If(texto, "").Trim()
            If texto.Length <= max Then Return {texto, ""}
            Dim corte = texto.LastIndexOf(" "c, max)
            If corte <= 0 Then corte = max
            Return {texto.Substring(0, corte).Trim(), texto.Substring(corte).Trim()}
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class UtilService

        ''' <summary>The names of the months, by number (1 Janeiro .. 12 Dezembro).</summary>
        Public Shared Function GetDicionarioMeses() As Dictionary(Of Integer, String)
            Dim pt = Globalization.CultureInfo.GetCultureInfo("pt-PT")
            ' A new dictionary is built on every call. Each pt-PT month name is passed through
            ' ToTitleCase, so 3 gives "Março".
            Return Enumerable.Range(1, 12).ToDictionary(Function(m) m, Function(m) pt.TextInfo.ToTitleCase(pt.DateTimeFormat.GetMonthName(m)))
        End Function

    End Class

End Namespace
