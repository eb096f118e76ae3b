' Declares message classes, each built with a source string that goes straight to the base
' constructor, plus a payload for some. All but one derive directly from MessageBase;
' AlteraNomeFotoAlunoProfissional goes through AlteraNomeFotoAlunoBase instead. Most payload
' fields are set once in the constructor and exposed through ReadOnly properties, so their values
' stay fixed after creation; ClicouDisciplinaModuloBlocoProfissional alone has public setters.
' Many classes carry no payload at all, so the class type is the only thing a receiver can
' inspect. Lists, DTOs and controls are held by reference rather than copied, so later changes
' made by their owner show through the message.
Imports InovarMais.Core.Bus

Namespace Msg
''' <summary>
''' Carries two integer keys, pkmatricula and PkOrientador, both fixed at construction; nothing
''' checks for zero or negative values, so a 0 key reaches receivers unchanged.
''' </summary>
Public Class AlteraAlunoDossierProfissional
    Inherits MessageBase
    Private _pkmatricula As Integer
    Private _PkOrientador As Integer

    Public ReadOnly Property pkmatricula As Integer
        Get
            Return _pkmatricula
        End Get
    End Property

    Public ReadOnly Property PkOrientador As Integer
        Get
            Return _PkOrientador
        End Get
    End Property

    ''' <summary>
    ''' The parameter PkOrientador has the same name as the property, and inside the constructor the
    ''' bare name binds to the parameter. That is why the value is stored through the backing field
    ''' _PkOrientador and not through the read-only property.
    ''' </summary>
    Public Sub New(ByVal source As String, ByVal PKmatriculaAluno As Integer, PkOrientador As Integer)
        MyBase.New(source)
        _pkmatricula = PKmatriculaAluno
        _PkOrientador = PkOrientador
    End Sub
End Class
''' <summary>
''' No payload beyond source: this and the next three classes differ only in type, so a receiver has
''' to distinguish them by class.
''' </summary>
Public Class AlteraAlunosAulasApoioProfissional
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

Public Class AlteraCalendarioProvasProfissional
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

Public Class AlteraDisciplinasModulosEpocaRecupProfissional
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class
Public Class AlteraEpocaRecuperacaoActivaProfissional
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

''' <summary>
''' Passes both source and idAlunoAlterado to AlteraNomeFotoAlunoBase; any storage or exposure of
''' the id belongs to that base class, because this class adds no members of its own.
''' </summary>
Public Class AlteraNomeFotoAlunoProfissional
    Inherits AlteraNomeFotoAlunoBase
    Public Sub New(source As String, idAlunoAlterado As Integer)
        MyBase.New(source, idAlunoAlterado)
    End Sub
End Class

''' <summary>
''' Carries the disciplina id, the module matricula line id and the AlterouNota_Habilitacoes flag,
''' each stored exactly as passed and readable only.
''' </summary>
Public Class AlterouNotaModuloProfissional
    Inherits MessageBase
    ''' <summary>
    ''' The parameters start with an underscore but differ from the field names (for example
    ''' _IDDisciplinaAlterada versus _IDDisciplina). Each assignment below therefore writes the
    ''' private field and does not touch a parameter.
    ''' </summary>
    Public Sub New(source As String, _IDDisciplinaAlterada As Integer, _IDLinhaMatriculaModuloAlterada As Integer, _AlterouNotaHabilitacoes As Boolean)
        MyBase.New(source)

        _IDDisciplina = _IDDisciplinaAlterada
        _IDLinhaMatriculaModulo = _IDLinhaMatriculaModuloAlterada
        _AlterouNota_Habilitacoes = _AlterouNotaHabilitacoes

    End Sub
    Private _IDDisciplina As Integer
    Private _IDLinhaMatriculaModulo As Integer
    Private _AlterouNota_Habilitacoes As Boolean


    Public ReadOnly Property IDDisciplina As Integer
        Get
            Return _IDDisciplina
        End Get
    End Property

    Public ReadOnly Property IDLinhaMatriculaModulo As Integer
        Get
            Return _IDLinhaMatriculaModulo
        End Get
    End Property
    Public ReadOnly Property AlterouNota_Habilitacoes As Boolean
        Get
            Return _AlterouNota_Habilitacoes
        End Get
    End Property
End Class

''' <summary>
''' Bundles nine context values into one read-only message. Apart from ListaFaltas, whose items can
''' still change through the shared list, none of them can be altered after construction.
''' </summary>
Public Class AlterouSumarioApoioClicadoProfissional
    Inherits MessageBase

    ''' <summary>
    ''' VB names are case-insensitive, so parameters such as tempoLectivo, grupo and AnoLectivo hide
    ''' the same-named properties inside this constructor. The right-hand sides below read the
    ''' arguments. The left-hand sides must name the underscore fields, because the properties are
    ''' ReadOnly.
    ''' </summary>
    Public Sub New(source As String, diaFalta As Date, idTempoLectivo As Integer, tempoLectivo As String, idDisciplina As Integer, idProfessor As Integer, idSumarioApoio As Integer, grupo As String, listaFaltas As List(Of InovarProfissionalDAL.DALDTOs.DTOSumarioFaltaApoio), AnoLectivo As Integer)
        MyBase.New(source)
        ' The argument diaFalta is stored under a different name and read back as DataFalta.
        _DataFalta = diaFalta
        _IDTempoLectivo = idTempoLectivo
        _TempoLectivo = tempoLectivo
        _IDDisciplina = idDisciplina
        _IDProfessor = idProfessor
        _IDSumarioApoio = idSumarioApoio
        _Grupo = grupo
        ' listaFaltas is stored by reference. The sender and every reader share one List, so
        ' adding or removing items after creation changes what ListaFaltas returns, and a Nothing
        ' argument makes ListaFaltas return Nothing.
        _ListaFaltas = listaFaltas
        _AnoLectivo = AnoLectivo
    End Sub
    Private _DataFalta As Date
    Private _IDTempoLectivo As Integer
    Private _TempoLectivo As String
    Private _IDDisciplina As Integer
    Private _IDProfessor As Integer
    Private _IDSumarioApoio As Integer
    Private _Grupo As String
    Private _ListaFaltas As List(Of InovarProfissionalDAL.DALDTOs.DTOSumarioFaltaApoio)
    Private _AnoLectivo As Integer
    Public ReadOnly Property DataFalta As Date
        Get
            Return _DataFalta
        End Get
    End Property
    Public ReadOnly Property IDTempoLectivo As Integer
        Get
            Return _IDTempoLectivo
        End Get
    End Property
    Public ReadOnly Property TempoLectivo As String
        Get
            Return _TempoLectivo
        End Get
    End Property
    Public ReadOnly Property IDDisciplina As Integer
        Get
            Return _IDDisciplina
        End Get
    End Property
    Public ReadOnly Property IDProfessor As Integer
        Get
            Return _IDProfessor
        End Get
    End Property
    Public ReadOnly Property IDSumarioApoio As Integer
        Get
            Return _IDSumarioApoio
        End Get
    End Property
    Public ReadOnly Property Grupo As String
        Get
            Return _Grupo
        End Get
    End Property
    Public ReadOnly Property ListaFaltas As List(Of InovarProfissionalDAL.DALDTOs.DTOSumarioFaltaApoio)
        Get
            Return _ListaFaltas
        End Get
    End Property

    Public ReadOnly Property AnoLectivo As Integer
        Get
            Return _AnoLectivo
        End Get
    End Property
End Class

Public Class AlterouTurnosProfissional
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub

End Class

''' <summary>
''' Carries only the integer id passed as _IDMatriculaApagada, exposed as IDMatricula; no validation
''' is applied to it.
''' </summary>
Public Class ApagaMatriculaProfissional
    Inherits MessageBase


    Public Sub New(ByVal source As String, _IDMatriculaApagada As Integer)
        MyBase.New(source)

        _IDMatricula = _IDMatriculaApagada

    End Sub
    Private _IDMatricula As Integer

    Public ReadOnly Property IDMatricula As Integer
        Get
            Return _IDMatricula
        End Get
    End Property


End Class
''' <summary>
''' Unlike the other messages in this file, every property here has a public setter. Any holder of
''' the message can therefore replace the control, the DisciplinaModulo text, the Bloco number or
''' the integer list after construction, and later readers see the replacement.
''' </summary>
Public Class ClicouDisciplinaModuloBlocoProfissional
    Inherits MessageBase
    ''' <summary>
    ''' The lowercase parameters c, bloco and lAlunos match their properties case-insensitively, so
    ''' the body writes the underscore fields directly. The control and the list are stored by
    ''' reference: receivers act on the same live control instance and the same List object the
    ''' caller passed.
    ''' </summary>
    Public Sub New(ByVal source As String, lAlunos As List(Of Integer), bloco As Integer, DisciplinaModulo As String, c As Gizmox.WebGUI.Forms.Control)
        MyBase.New(source)

        _lAlunos = lAlunos
        _Bloco = bloco
        _DisciplinaModulo = DisciplinaModulo
        _C = c
    End Sub
    ''' <summary>
    ''' Holds a Gizmox WebGUI control; the property exposes it as-is with no check, so Nothing is
    ''' accepted.
    ''' </summary>
    Private _C As Gizmox.WebGUI.Forms.Control
    Public Property C() As Gizmox.WebGUI.Forms.Control
        Get
            Return _C
        End Get
        Set(ByVal value As Gizmox.WebGUI.Forms.Control)
            _C = value
        End Set
    End Property

    Private _DisciplinaModulo As String
    Public Property DisciplinaModulo() As String
        Get
            Return _DisciplinaModulo
        End Get
        Set(ByVal value As String)
            _DisciplinaModulo = value
        End Set
    End Property

    Private _Bloco As Integer
    Public Property Bloco() As Integer
        Get
            Return _Bloco
        End Get
        Set(ByVal value As Integer)
            _Bloco = value
        End Set
    End Property
    ''' <summary>
    ''' The setter of LAlunos only swaps the reference; it does not copy the incoming list.
    ''' </summary>
    Private _lAlunos As List(Of Integer)
    Public Property LAlunos() As List(Of Integer)
        Get
            Return _lAlunos
        End Get
        Set(ByVal value As List(Of Integer))
            _lAlunos = value
        End Set
    End Property


End Class

''' <summary>
''' Four payload-free menu messages follow (Emails, FCT, PAP, Reunioes); each is a separate type, so
''' the only way to tell which one fired is by its class.
''' </summary>
Public Class ClicouNoMenuEmailsProfissional
    Inherits MessageBase
    Public Sub New(ByVal source As String)
        MyBase.New(source)
    End Sub
End Class

Public Class ClicouNoMenuFCTProfissional
    Inherits MessageBase
    Public Sub New(ByVal source As String)
        MyBase.New(source)
    End Sub
End Class

Public Class ClicouNoMenuPAPProfissional
    Inherits MessageBase
    Public Sub New(ByVal source As String)
        MyBase.New(source)
    End Sub
End Class

Public Class ClicouNoMenuReunioesProfissional
    Inherits MessageBase
    Public Sub New(ByVal source As String)
        MyBase.New(source)
    End Sub
End Class

''' <summary>
''' ConfigsAlteradasProfissional and ControloAlteradoProfissional carry nothing beyond source.
''' </summary>
Public Class ConfigsAlteradasProfissional
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

Public Class ControloAlteradoProfissional
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class


''' <summary>
''' Carries one FCT evaluation update: the matricula line id, NotaFCT with DataNotaFCT,
''' NotaFinalFCT, and the TemCargaHorariaFCTAlt flag with its CargaHorariaFCTAlt value.
''' </summary>
Public Class DadosAvaliacaoFCTAlteradosProfissional
    Inherits MessageBase

    ''' <summary>
    ''' CargaHorariaAlternativa is stored whatever TemCargaHorariaalternativa says; the constructor
    ''' does not zero it when the flag is False. A reader that needs the value's meaning must check
    ''' TemCargaHorariaFCTAlt first.
    ''' </summary>
    Public Sub New(source As String, _idLinhaMatriculaAlunoFCT As Integer, _NotaAlunoFCT As Double, _DataNotaAlunoFCT As String, _NotaFinalAlunoFCT As Double, TemCargaHorariaalternativa As Boolean, CargaHorariaAlternativa As Double)
        MyBase.New(source)
        _NotaFCT = _NotaAlunoFCT
        ' The date arrives and stays a String and is never parsed. Its format is whatever the
        ' sender produced, and an empty string or Nothing passes through unchanged.
        _DataNotaFCT = _DataNotaAlunoFCT

        _idMatriculaFCT = _idLinhaMatriculaAlunoFCT

        _NotaFinalFCT = _NotaFinalAlunoFCT

        _TemCargaHorariaFCTAlt = TemCargaHorariaalternativa
        _CargaHorariaFCTAlt = CargaHorariaAlternativa
    End Sub

    ''' <summary>
    ''' The Integer id parameter is widened to Double here. Every Integer converts exactly (1234
    ''' becomes 1234.0), but readers receive a Double and must convert it back wherever an integer
    ''' key is needed.
    ''' </summary>
    Private _idMatriculaFCT As Double
    Public ReadOnly Property idMatriculaFCT As Double
        Get
            Return _idMatriculaFCT
        End Get
    End Property

    Private _NotaFCT As Double
    Public ReadOnly Property NotaFCT As Double
        Get
            Return _NotaFCT
        End Get
    End Property

    Private _DataNotaFCT As String
    Public ReadOnly Property DataNotaFCT As String
        Get
            Return _DataNotaFCT
        End Get
    End Property

    Private _NotaFinalFCT As Double
    Public ReadOnly Property NotaFinalFCT As Double
        Get
            Return _NotaFinalFCT
        End Get
    End Property

    Private _TemCargaHorariaFCTAlt As Boolean
    Public ReadOnly Property TemCargaHorariaFCTAlt As Boolean
        Get
            Return _TemCargaHorariaFCTAlt
        End Get
    End Property
    Private _CargaHorariaFCTAlt As Double
    Public ReadOnly Property CargaHorariaFCTAlt As Double
        Get
            Return _CargaHorariaFCTAlt
        End Get
    End Property
End Class

''' <summary>
''' Repeats every member of DadosAvaliacaoFCTAlteradosProfissional and adds HorasPS, NotaPS and
''' DataNotaPS plus HorasEst, NotaEst and DataNotaEst. It does not inherit from that class, so code
''' typed against one class does not accept the other.
''' </summary>
Public Class DadosAvaliacaoFCTAlteradosProfissional_PS
    Inherits MessageBase

    ''' <summary>
    ''' HorasPS, NotaPS and DataNotaPS are both parameter and property names. VB binds the bare name
    ''' to the parameter inside the constructor, so _HorasPS = HorasPS stores the argument instead
    ''' of reading the property, which is still zero at that point.
    ''' </summary>
    Public Sub New(source As String, _idLinhaMatriculaAlunoFCT As Integer, _NotaAlunoFCT As Double, _DataNotaAlunoFCT As String, _NotaFinalAlunoFCT As Double, TemCargaHorariaalternativa As Boolean, CargaHorariaAlternativa As Double, HorasPS As Double, NotaPS As Double, DataNotaPS As String, HorasEstagio As Double, NotaEstagio As Double, DataNotaEstagio As String)
        MyBase.New(source)
        _NotaFCT = _NotaAlunoFCT
        _DataNotaFCT = _DataNotaAlunoFCT

        _idMatriculaFCT = _idLinhaMatriculaAlunoFCT

        _NotaFinalFCT = _NotaFinalAlunoFCT

        _TemCargaHorariaFCTAlt = TemCargaHorariaalternativa
        _CargaHorariaFCTAlt = CargaHorariaAlternativa

        _HorasPS = HorasPS
        _NotaPS = NotaPS


        _DataNotaPS = DataNotaPS


        ' The Estagio arguments are stored under shorter Est names: HorasEstagio goes to
        ' _HorasEst, and the same holds for the nota and the date.
        _HorasEst = HorasEstagio
        _NotaEst = NotaEstagio
        _DataNotaEst = DataNotaEstagio


    End Sub

    ''' <summary>
    ''' As in the class above, the Integer id becomes a Double on storage.
    ''' </summary>
    Private _idMatriculaFCT As Double
    Public ReadOnly Property idMatriculaFCT As Double
        Get
            Return _idMatriculaFCT
        End Get
    End Property

    Private _NotaFCT As Double
    Public ReadOnly Property NotaFCT As Double
        Get
            Return _NotaFCT
        End Get
    End Property

    Private _DataNotaFCT As String
    Public ReadOnly Property DataNotaFCT As String
        Get
            Return _DataNotaFCT
        End Get
    End Property

    Private _NotaFinalFCT As Double
    Public ReadOnly Property NotaFinalFCT As Double
        Get
            Return _NotaFinalFCT
        End Get
    End Property

    Private _TemCargaHorariaFCTAlt As Boolean
    Public ReadOnly Property TemCargaHorariaFCTAlt As Boolean
        Get
            Return _TemCargaHorariaFCTAlt
        End Get
    End Property
    Private _CargaHorariaFCTAlt As Double
    Public ReadOnly Property CargaHorariaFCTAlt As Double
        Get
            Return _CargaHorariaFCTAlt
        End Get
    End Property


    Private _HorasPS As Double
    Private _NotaPS As Double
    Private _DataNotaPS As String
    Private _HorasEst As Double
    Private _NotaEst As Double
    Private _DataNotaEst As String

    Public ReadOnly Property HorasPS As Double
        Get
            Return _HorasPS
        End Get
    End Property

    Public ReadOnly Property NotaPS As Double
        Get
            Return _NotaPS
        End Get
    End Property

    Public ReadOnly Property DataNotaPS As String
        Get
            Return _DataNotaPS
        End Get
    End Property

    Public ReadOnly Property HorasEst As Double
        Get
            Return _HorasEst
        End Get
    End Property

    Public ReadOnly Property NotaEst As Double
        Get
            Return _NotaEst
        End Get
    End Property

    Public ReadOnly Property DataNotaEst As String
        Get
            Return _DataNotaEst
        End Get
    End Property
End Class

''' <summary>
''' Holds a DTOListaEmpresas from InovarProfissionalDAL. DadosEmpresaAlterados in Mensagens_Geral
''' wraps a same-named DTO from InovarServices, but both the message classes and the DTO types are
''' distinct, so neither can stand in for the other.
''' </summary>
Public Class DadosEmpresaAlteradosProfissional
    Inherits MessageBase
    Public Sub New(ByVal Source As String, _Empresa As InovarProfissionalDAL.DALDTOs.DTOListaEmpresas)
        MyBase.New(Source)
        _DadosEmpresa = _Empresa
    End Sub
    Private _DadosEmpresa As InovarProfissionalDAL.DALDTOs.DTOListaEmpresas
    Public ReadOnly Property DadosEmpresa As InovarProfissionalDAL.DALDTOs.DTOListaEmpresas
        Get
            Return _DadosEmpresa
        End Get
    End Property
End Class

''' <summary>
''' Keeps the FCT matricula id as Integer, while the two evaluation messages above keep theirs as
''' Double.
''' </summary>
Public Class DadosEstagioAlunoFCTAlteradosProfissional
    Inherits MessageBase
    Public Sub New(source As String, _IDMatriculaAlunoFCT As Integer)
        MyBase.New(source)
        _IDMatriculaFCT = _IDMatriculaAlunoFCT
    End Sub
    Private _IDMatriculaFCT As Integer
    Public ReadOnly Property IDMatriculaFCT As Integer
        Get
            Return _IDMatriculaFCT
        End Get

    End Property
End Class

''' <summary>
''' Pairs the PAP matricula id with NotaPAP; both are stored as given, with no range check on the
''' nota.
''' </summary>
Public Class DadosRegistoPAPAlteradosProfissional
    Inherits MessageBase
    Public Sub New(source As String, _IDMatriculaAlunoPAP As Integer, _NotaAlunoPAP As Double)
        MyBase.New(source)
        _IDMatriculaPAP = _IDMatriculaAlunoPAP
        _NotaPAP = _NotaAlunoPAP

    End Sub
    Private _IDMatriculaPAP As Integer
    Public ReadOnly Property IDMatriculaPAP As Integer
        Get
            Return _IDMatriculaPAP
        End Get
    End Property

    Private _NotaPAP As Double
    Public ReadOnly Property NotaPAP As Double
        Get
            Return _NotaPAP
        End Get
    End Property
End Class
''' <summary>
''' Payload-free; it is a separate type from NovaEmpresaCriada in Mensagens_Geral.
''' </summary>
Public Class NovaEmpresaCriadaProfissional
    Inherits MessageBase
    Public Sub New(ByVal Source As String)
        MyBase.New(Source)
    End Sub
End Class
End Namespace
