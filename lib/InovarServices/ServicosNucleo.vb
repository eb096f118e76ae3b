Imports System.Runtime.CompilerServices
Imports InovarServices.DALDTOs

Namespace InovarServices.GLOBAL_

    Partial Public Class EscolaService

        ''' <summary>The identification record of the school (table escola); a new, empty one when the school is not there.</summary>
        Public Function TryGetDadosEscola(idEscola As Integer) As InovarDal.DALIDENT.Escola
            Return New InovarDal.DALIDENT.Escola(idEscola)
        End Function

    End Class

    Partial Public Class CursoLivreService

        ''' <summary>True when the school year (grade) of key idAno belongs to a free course (ano.cursolivre).</summary>
        Public Shared Function IsCursoLivreByIdAno(idAno As Integer) As Boolean
            Dim o = Db.S("SELECT cursolivre FROM ano WHERE pk_ano = @a", "a", idAno)
            Return o IsNot Nothing AndAlso CBool(o)
        End Function

    End Class

    Partial Public Class TransferenciaAlunosService

        ''' <summary>A school that also uses the program, to which students can be transferred.</summary>
        Partial Public Class EscolaClienteGalmelio
            Public Property Id As Integer
            Public Property Nome As String = ""
            Public Property Codigo As String = ""
        End Class

    End Class

End Namespace

Namespace InovarServices.GLOBAL_.Profissional

    Partial Public Class ProfisionalService

        ''' <summary>The saved configuration of the professional courses of a school (a new record when there is none).</summary>
        Public Shared Function GetConfig(idEscola As Integer) As InovarProfissionalDAL.DAL.Configuracao
            Return New InovarProfissionalDAL.DAL.Configuracao("Fk_Escola", idEscola)
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class AnoLectivoService

        ''' <summary>The school years (table anolectivo), oldest first.</summary>
        Public Function DaListaAnosLectivos(pkEscola As Integer) As InovarDal.DALIDENT.AnoLectivoCollection
            Return New InovarDal.DALIDENT.AnoLectivoCollection().OrderByAsc("Ano").Load()
        End Function

        ''' <summary>The school years for a school in Angola: the same table, where a year is the calendar year it runs in.</summary>
        Public Function DaListaAnosLetivosAngola(pkEscola As Integer) As InovarDal.DALIDENT.AnoLectivoCollection
            Return DaListaAnosLectivos(pkEscola)
        End Function

    End Class

    ''' <summary>The log of the print options chosen (table logimpressao).</summary>
    Partial Public Class LogService

        Private ReadOnly _utilizador As String
        Private ReadOnly _ip As String

        Public Sub New(utilizador As String, ip As String)
            _utilizador = utilizador
            _ip = ip
        End Sub

        ''' <summary>Writes one entry: the key of what is logged, its value (text), an optional object (kept as JSON) and a note.</summary>
        Public Sub SetLog(chave As String, valor As String, objeto As Object, observacoes As String)
            Db.X("INSERT INTO logimpressao (chave, valor, objeto, observacoes, utilizador, ip, data) VALUES (@c, @v, @o, @obs, @u, @ip, now())",
                 "c", chave, "v", valor, "o", If(objeto Is Nothing, Nothing, Newtonsoft.Json.JsonConvert.SerializeObject(objeto)),
                 "obs", observacoes, "u", _utilizador, "ip", _ip)
        End Sub

    End Class

End Namespace

Namespace InovarServices.Angola

    Partial Public Class AngolaHelper

        ''' <summary>
        ''' The text of a school year in Angola, where the year runs inside one calendar year: the
        ''' text saved for it (anolectivo.anolectivo) or the year itself.
        ''' </summary>
        Public Shared Function GetRealAnoLetivo(ano As Integer) As String
            Dim o = Db.S("SELECT anolectivo FROM anolectivo WHERE ano = @a AND coalesce(anolectivo, '') <> '' LIMIT 1", "a", ano)
            Return If(o Is Nothing, ano.ToString(), CStr(o))
        End Function

    End Class

End Namespace

Namespace InovarServices

    ''' <summary>The questionnaires of the re-enrolment (renovação de matrícula) of a school year.</summary>
    Partial Public Class QRenovacaoService

        Partial Public Class Questionario
            Public Property ID As Integer
            Public Property Titulo As String = ""
            Public Property Nivel As Integer
            Public Property NivelTxt As String = ""
        End Class

        ''' <summary>The questionnaires of the school year, with the name of the level they are for.</summary>
        Public Function GetQuestionarios(anoLectivo As Integer) As List(Of Questionario)
            Return Db.Q("SELECT q.pk_qrenovacao, q.titulo, q.fk_nivelensino, coalesce(n.descricao, '') AS nivel FROM qrenovacao q " &
                        "LEFT JOIN nivelensino n ON n.pk_nivelensino = q.fk_nivelensino WHERE q.anolectivo = @a ORDER BY q.titulo", "a", anoLectivo) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New Questionario With {
                    .ID = Db.I(r, "pk_qrenovacao"), .Titulo = Db.Str(r, "titulo"), .Nivel = Db.I(r, "fk_nivelensino"), .NivelTxt = Db.Str(r, "nivel")}).ToList()
        End Function

    End Class

End Namespace

Namespace InovarServices.AcessoMenusAlunos

    Partial Public Class ConfiguracaoDeAcesso

        ''' <summary>True when the profile may only look: it can neither edit, insert nor delete.</summary>
        Public ReadOnly Property SoLeitura As Boolean
            Get
                Return Not (PEditar OrElse PInserir OrElse PApagar)
            End Get
        End Property

    End Class

    Partial Public Class AcessoMenusViewModel

        ''' <summary>The names of the profiles of the application, in order.</summary>
        Public Function DaListaPerfis() As List(Of String)
            Return CarregaDcPerfis().Values.OrderBy(Function(n) n).ToList()
        End Function

    End Class

    Public Module ConfigureAccessExtensions

        ''' <summary>Disposes the screen that described its access, when it holds resources.</summary>
        <Extension>
        Public Sub TryDispose(instancia As IConfigureAccess)
            Dim d = TryCast(instancia, IDisposable)
            If d IsNot Nothing Then d.Dispose()
        End Sub

    End Module

End Namespace

Namespace InovarProfissionalDAL.DAL

    Partial Public Class AnoLectivoService

        ''' <summary>The school years of the professional courses (table anolectivo of that database), oldest first.</summary>
        Public Function DaListaAnosLectivos(idEscola As Integer) As DataSet
            Dim ds As New DataSet()
            Dim dt = Q("SELECT * FROM anolectivo ORDER BY ano")
            dt.TableName = "AnoLectivo"
            ds.Tables.Add(dt)
            Return ds
        End Function

    End Class

    Partial Public Class TurmaService

        ''' <summary>True when the teacher is the class director of the professional class.</summary>
        Public Function VerificaDirectorTumaDaTurma(idTurma As Integer, idProfessor As Integer) As Boolean
            Return Int("SELECT count(*) FROM turma WHERE pk_turma = @t AND fk_professordirectorturma = @p", "t", idTurma, "p", idProfessor) > 0
        End Function

        ''' <summary>True when the teacher is the course director of the professional class.</summary>
        Public Function VerificaDirectorCursoDaTurma(idTurma As Integer, idProfessor As Integer) As Boolean
            Return Int("SELECT count(*) FROM turma WHERE pk_turma = @t AND fk_professordirectorcurso = @p", "t", idTurma, "p", idProfessor) > 0
        End Function

    End Class

    Partial Public Class ImagensService

        ''' <summary>The logos of the reports of the professional courses of a school (table logotiposrelatoriosprofissional).</summary>
        Public Function DaLogotiposRelatoriosByte(idEscola As Integer) As InovarProfissionalDAL.DALDTOs.DTOLogotiposRelatoriosByte
            Dim dto As New InovarProfissionalDAL.DALDTOs.DTOLogotiposRelatoriosByte
            Dim dt = Q("SELECT logotipo_escola, logotipoescola_direita, logotipo_me, logotipo_mt, logotipo_fse FROM logotiposrelatoriosprofissional WHERE fk_escola = @e", "e", idEscola)
            If dt.Rows.Count > 0 Then
                Dim r = dt.Rows(0)
                dto.Logotipo_Escola = Global.InovarServices.Db.Bytes(r, "logotipo_escola")
                dto.LogotipoEscola_Direita = Global.InovarServices.Db.B(r, "logotipoescola_direita")
                dto.Logotipo_ME = Global.InovarServices.Db.Bytes(r, "logotipo_me")
                dto.Logotipo_MT = Global.InovarServices.Db.Bytes(r, "logotipo_mt")
                dto.Logotipo_FSE = Global.InovarServices.Db.Bytes(r, "logotipo_fse")
            End If
            Return dto
        End Function

    End Class

End Namespace
