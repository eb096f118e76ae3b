' Holds the signed-in user's identity, assigned role names and per-class responsibilities, and
' answers permission checks against them. There are two kinds of role check. Pode, and the E_
' helpers built on it, compare enum descriptions with the selected profile of the user stored in
' the session. Contem, and its callers, compare them with the assigned Tipos list. The director
' and mediator checks instead look up class IDs in their own lists.
Imports System.Runtime.CompilerServices
Imports InovarMais.Core.Extensions
Imports InovarServices.AcessoMenusAlunos

Public Class SessionHelperUser
  Public Property ForcaAlteracaoPassword As Boolean = False
  Public Property MfaDocenteByPass As Boolean = False
  Public Property ApiSessionID As Integer
  Public Property ID As Integer
  Public Property Nome As String = ""
  Public Property Username As String = ""
  Public Property IDProfessor As Integer
  Public Property IDProfessorInicioSessao As Integer
  ''' <summary>
  ''' Class IDs for which the user is class director; E_DirectorTurma reads it.
  ''' </summary>
  Public Property IDsTurmaDirectorTurma As New List(Of Integer)
  Public Property IDsTurmaDirectorCurso As New List(Of Integer)
  Public Property IDsTurmaDirectorTurmaProfissional As New List(Of Integer)
  Public Property IDsTurmaDirectorCursoProfissional As New List(Of Integer)
  Public Property IDsTurmaMediadorTurmaEFA As New List(Of Integer)
  ''' <summary>
  ''' Backing list for Tipos. It starts empty, so Contem returns False until roles are assigned.
  ''' </summary>
  Private _Tipos As New List(Of String)
  Public Property Tipos As List(Of String)
    Get
      Return _Tipos
    End Get
    Set(ByVal value As List(Of String))
      ' Normalises on assignment, so {"professor","PROFESSOR","Aluno"} becomes
      ' {"PROFESSOR","ALUNO"}. The getter hands out this same list, so entries added through it
      ' skip this normalisation.
      _Tipos = (From x In value Select x.ToUpper).Distinct.ToList
    End Set
  End Property
  Public Property PerfilSelecionado As String

  ''' <summary>
  ''' Runs every Perfis value through Pode one at a time. The result follows the session user's
  ''' selected profile, not the assigned Tipos, and includes each value whose description equals
  ''' that selection.
  ''' </summary>
  Public Function MeusPerfis() As Perfis()
    Dim ret = New List(Of Perfis)()

    For Each perfil As Perfis In [Enum].GetValues(GetType(Perfis))
      If Pode(perfil) Then
        ret.Add(perfil)
      End If
    Next

    Return ret.ToArray()
  End Function
  Public Function Pode(ParamArray perfisPermitidos() As Perfis) As Boolean
    ' Reads PerfilSelecionado from the user held in the session, not from this instance, so
    ' calling it on another SessionHelperUser still answers for the session user. The string
    ' comparison is exact and case-sensitive.
    Return perfisPermitidos.Select(Function(x) x.GetDescription).Contains(SessionHelper.GetFromSession.User.PerfilSelecionado)
  End Function
  Public Function Contem(ParamArray perfisPermitidos() As Perfis) As Boolean
    Dim perfisNomes = perfisPermitidos.Select(Function(x) x.GetDescription)
    ' Tipos holds upper-cased names and Intersect uses default string equality, so a description
    ' counts only if it is spelled exactly like the upper-cased entry.
    Dim perfisQueSeIntercetam = Tipos.Intersect(perfisNomes)
    Return perfisQueSeIntercetam.Count > 0
  End Function
  Public Function E_Administrador() As Boolean
    ' A selected GALMELIO role counts as administrator.
    If Me.E_INOVAR Then
      Return True
    Else
      Return Pode(Perfis.Administrador)
    End If
  End Function
  Public Function E_Professor() As Boolean
    Return Pode(Perfis.Professor)
  End Function
  Public Function E_Executivo() As Boolean
    Return Pode(Perfis.Executivo)
  End Function
  Public Function E_Aluno() As Boolean
    Return Pode(Perfis.Aluno)
  End Function
  Public Function E_Servicos() As Boolean
    Return Pode(Perfis.Servicos)
  End Function
  Public Function E_Consulta() As Boolean
    Return Pode(Perfis.Consulta)
  End Function
  Public Function E_OTL() As Boolean
    Return Pode(Perfis.OTL)
  End Function
  Public Function E_AuxiliarPortaria() As Boolean
    Return Pode(Perfis.AuxiliarPortaria)
  End Function
  ''' <summary>
  ''' A pkTurma of 0 asks whether the user mediates any class at all; any other value asks about
  ''' that class only. With IDs {12, 40}, the values 0 and 40 give True and 7 gives False.
  ''' </summary>
  Public Function E_MediadorTurmaEFA(Optional pkTurma As Integer = 0) As Boolean
    If pkTurma = 0 Then
      Return IDsTurmaMediadorTurmaEFA.Any
    End If
    Return IDsTurmaMediadorTurmaEFA.Contains(pkTurma)
  End Function
  ''' <summary>
  ''' Follows the same 0-means-any rule as E_MediadorTurmaEFA, and so do the other director checks
  ''' below, each against its own list.
  ''' </summary>
  Public Function E_DirectorTurma(Optional pkTurma As Integer = 0) As Boolean
    If pkTurma = 0 Then
      Return IDsTurmaDirectorTurma.Any
    End If
    Return IDsTurmaDirectorTurma.Contains(pkTurma)
  End Function
  Public Function E_DirectorCurso(Optional pkTurma As Integer = 0) As Boolean
    If pkTurma = 0 Then
      Return IDsTurmaDirectorCurso.Any
    End If
    Return IDsTurmaDirectorCurso.Contains(pkTurma)
  End Function
  Public Function E_DirectorTurmaProfissional(Optional pkTurma As Integer = 0) As Boolean
    If pkTurma = 0 Then
      Return IDsTurmaDirectorTurmaProfissional.Any
    End If
    Return IDsTurmaDirectorTurmaProfissional.Contains(pkTurma)
  End Function
  Public Function E_DirectorCursoProfissional(Optional pkTurma As Integer = 0) As Boolean
    If pkTurma = 0 Then
      Return IDsTurmaDirectorCursoProfissional.Any
    End If
    Return IDsTurmaDirectorCursoProfissional.Contains(pkTurma)
  End Function
  Public Function E_INOVAR() As Boolean
    Return Pode(Perfis.GALMELIO)
  End Function
  ''' <summary>
  ''' Unlike E_GALMELIO, this checks the assigned roles, not the selected one.
  ''' </summary>
  Public Function TEM_GALMELIO() As Boolean
    Return Contem(Perfis.GALMELIO)
  End Function
  Public Function E_CoordenadorProfissinal() As Boolean
    Return Pode(Perfis.CoordenadorProfissional)
  End Function

  Public Function E_CoordenadorEscola() As Boolean
    Return Pode(Perfis.CoordenadorEscola)
  End Function
  Public Function E_CoordenadorEFA() As Boolean
    Return Pode(Perfis.CoordenadorEFA)
  End Function
  Public Function E_CoordenadorDT() As Boolean
    Return Pode(Perfis.CoordenadorDT)
  End Function
  Public Function E_MarcacaoFaltas() As Boolean
    Return Pode(Perfis.MarcacaoFaltas)
  End Function
  Public Function E_DocenteEducacaoEspecial() As Boolean
    Return Pode(Perfis.DocenteEducacaoEspecial)
  End Function
  Public Function E_ConsultaTurmas() As Boolean
    Return Pode(Perfis.ConsultaTurmas)
  End Function
  Public Function E_Municipio() As Boolean
    Return Pode(Perfis.Municipio)
  End Function
  Public Function E_Matricula() As Boolean
    Return Pode(Perfis.Matricula)
  End Function
  Public Function E_MarcacaoFaltasSalaAula() As Boolean
    Return Pode(Perfis.MarcacaoFaltasSalaAula)
  End Function
  Public Function E_MarcacaoFaltasSalaAulaEntreDatas() As Boolean
    Return Pode(Perfis.MarcacaoFaltasSalaAulaEntreDatas)
  End Function
  Public Function E_Contabilidade() As Boolean
    Return Pode(Perfis.Contabilidade)
  End Function

  Public Function Pode_AcederDadosSensiveis() As Boolean
    ' False whenever GALMELIO is assigned, even when another role is selected.
    Return Not Contem(Perfis.GALMELIO)
  End Function
End Class
