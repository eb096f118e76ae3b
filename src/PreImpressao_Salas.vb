' Lets the user pick rooms occupied between a start date and an end date, and passes the chosen
' rooms to the print options. Both dates start at the current moment. OpcionalMethod can set them
' when its first parameter matches a fixed code, and React sets them from a bus message and then
' reloads the list. Load fills the list and then registers the control on the bus. BadDataOn
' requires at least one checked entry. Print turns the checked entries into an id-to-abbreviation
' dictionary.
Imports InovarMais.Core.Web.Style
Imports InovarServices.GLOBAL_
Imports InovarMais.Core

Public Class PreImpressao_Salas
    Inherits InovarMais.Core.Web.UserControlBase
    Implements ImPrePrintable, Bus.IHandle(Of PreImpressao_DataInicio_DataTermo.DatasAlteradas)

#Region "Variaveis"
    Private DTPDataInicio As DateTime = Now
    Private DTPDataTermo As DateTime = Now

    ''' <summary>
    ''' Keys are FK_Sala values and values are abbreviations. Print replaces this dictionary on
    ''' every call and hands its reference to the DTO.
    ''' </summary>
    Private ListaSalasAtransportar As New Dictionary(Of Integer, String)


    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim list As List(Of String) = New List(Of String)

        If Me.ListaSalas.CheckedIndices.Count = 0 Then
            list.Add("Escolha pelo menos uma sala.")
        End If

        Return list
    End Function

#End Region


#Region "Form Events"

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
        ' Dates are read from param(1) and param(2) only when param(0) equals "EB183". This method
        ' does not reload the list itself.
        If param(0) = "EB183" Then

            DTPDataInicio = CDate(param(1))
            DTPDataTermo = CDate(param(2))
        End If

    End Sub


    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        Dim i As Integer
        ListaSalasAtransportar = New Dictionary(Of Integer, String)

        ' Index 0 is the "<Todas>" row that RefreshList puts first. When it is checked, every room
        ' from index 1 on is taken, whatever else is checked, so id 0 never reaches the
        ' dictionary.
        If Me.ListaSalas.CheckedIndices.Contains(0) Then
            For i = 1 To Me.ListaSalas.Items.Count - 1

                ' ItemArray(0) and ItemArray(1) follow the FK_Sala and Abreviatura column order
                ' built in RefreshList. For example, with items "<Todas>", "A1" and "B2" and
                ' "<Todas>" checked, i runs from 1 to 2 and adds two entries.
                ListaSalasAtransportar.Add(CInt(DirectCast(Me.ListaSalas.Items(i), System.Data.DataRowView).Row.ItemArray(0)),
                                            CStr(DirectCast(Me.ListaSalas.Items(i), System.Data.DataRowView).Row.ItemArray(1)))
            Next
        Else
            ' Without "<Todas>", only the checked indices are used. The "<Todas>" row can't be
            ' among them here, because that case took the other branch.
            For Each Item In Me.ListaSalas.CheckedIndices
                ListaSalasAtransportar.Add(CInt(DirectCast(Me.ListaSalas.Items(CInt(Item)), System.Data.DataRowView).Row.ItemArray(0)),
                                            CStr(DirectCast(Me.ListaSalas.Items(CInt(Item)), System.Data.DataRowView).Row.ItemArray(1)))
            Next
        End If


        opcoes.SalasSelecionadas = ListaSalasAtransportar
    End Sub

    Private Sub PreImpressao_Salas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RefreshList()
        ' Registering after the first fill means only later date changes arrive through React.
        Bus.Register(Of PreImpressao_DataInicio_DataTermo.DatasAlteradas)(Me)
    End Sub

    Private Shared ReadOnly Property ConnRegular() As String
        Get
            Return InovarMais.Core.SQL.GetBdName(InovarMais.Core.Shared.BdItem.Regulares)
        End Get
    End Property

    Public ReadOnly Property Identity() As String Implements InovarMais.Core.Bus.IHandle(Of PreImpressao_DataInicio_DataTermo.DatasAlteradas).Identity
        Get
            ' The session id serves as this handler's identity on the bus.
            Return Me.SessionId
        End Get
    End Property

    Public Sub React(message As PreImpressao_DataInicio_DataTermo.DatasAlteradas) Implements InovarMais.Core.Bus.IHandle(Of PreImpressao_DataInicio_DataTermo.DatasAlteradas).React
        DTPDataInicio = message.DataInicio
        DTPDataTermo = message.DataFim
        RefreshList()
    End Sub

    Private Sub RefreshList()
        Dim ListaSalas As New DataTable
        ListaSalas.Columns.Add("FK_Sala")
        ListaSalas.Columns.Add("Abreviatura")


        ' .Date drops the time of day carried over from Now, so the query covers whole days.
        Dim dc = SalasService.HashSalasSimples(GestorSalasService.DaPKSalasOcupadasEntreDatas(DTPDataInicio.Date, DTPDataTermo.Date))

        For Each par As KeyValuePair(Of Integer, String) In dc
            ListaSalas.Rows.Add(par.Key, par.Value)
        Next

        ' With no occupied rooms, the list is emptied and gets no "<Todas>" row. Nothing can then
        ' be checked, so BadDataOn reports an error.
        If ListaSalas.Rows.Count = 0 Then
            Me.ListaSalas.DataSource = Nothing
            Exit Sub
        End If

        ListaSalas = ListaSalas.Sort("Abreviatura", True).ToTable()

        '--- Para adicionar "Todos" na ListBox ---
        Dim ListaComTodos As New DataTable
        ListaComTodos.Columns.Add("FK_Sala")
        ListaComTodos.Columns.Add("Abreviatura")

        ListaComTodos.Rows.Add(0, "<Todas>")

        ' The rooms are merged in after the "<Todas>" row is added, which keeps that row at index
        ' 0 for Print.
        ListaComTodos.Merge(ListaSalas)

        Me.ListaSalas.DataSource = ListaComTodos

        Me.ListaSalas.ValueMember = "FK_Sala"
        Me.ListaSalas.DisplayMember = "Abreviatura"

        InovarMais.Core.Web.Style.Styler.ForceApply(Me.ListaSalas)
    End Sub

#End Region


End Class
