Imports System.Runtime.CompilerServices
Imports MembershipRolesProfiles.RGPD

Namespace InovarServices

    Public Module RGPDExtensoes

        ''' <summary>The students of the keys given, one data subject each (see RGPD_Helper.GetEntidadeFromAlunos).</summary>
        <Extension>
        Public Function GetEntidadeFromAlunos(idsAlunos As List(Of Integer)) As List(Of RGPD_LOG_Entidade)
            Return RGPD_Helper.GetEntidadeFromAlunos(idsAlunos)
        End Function

        ''' <summary>The enrolments of the keys given, by key (see UtilService.HashMatricula).</summary>
        <Extension>
        Public Function HashMatricula(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALENSINOBASICO.Matricula)
            Return EnsinoBasico.UtilService.HashMatricula(pks)
        End Function

        ''' <summary>The guardians of the keys given, by key (see UtilService.HashEncEdc).</summary>
        <Extension>
        Public Function HashEncEdc(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALIDENT.EncarregadoEducacao)
            Return EnsinoBasico.UtilService.HashEncEdc(pks)
        End Function

    End Module

End Namespace

Namespace InovarServices

    ''' <summary>The personal fields of a teacher whose reading an RGPD log records (by name).</summary>
    Public Enum Dados_Sensiveis_Professores
        Email
        Telefone
    End Enum

End Namespace
