' Stand-in for the Gizmox.WebGUI web forms framework: the parts of the DataGridView (styles, rows, columns, cells).
' Columns derive from the framework's DataGridViewColumn, so that an array of them is an array of columns;
' each column holds cells of the framework, which all are a DataGridViewCell.

Namespace Gizmox.WebGUI.Forms

    ''' <summary>
    ''' Unlike the Visual WebGUI grid parts, these styles, rows, columns and cells derive from their
    ''' Windows Forms counterparts and work as the desktop grid's parts. DataGridViewCell is an
    ''' interface here rather than a class, and it has only the four members shown, so code that
    ''' uses other members of the library's cell will not compile against it. The image cell also
    ''' shows a ResourceHandle by calling its ToImage, because the Windows Forms cell cannot draw
    ''' one itself.
    ''' </summary>
    Public Class DataGridViewCellStyle
        Inherits System.Windows.Forms.DataGridViewCellStyle

        Public Sub New()
        End Sub

    End Class

    Public Class DataGridViewColumnHeaderCell
        Inherits System.Windows.Forms.DataGridViewColumnHeaderCell

        Public Sub New()
        End Sub

    End Class

    Public Class DataGridViewRow
        Inherits System.Windows.Forms.DataGridViewRow

        Public Sub New()
        End Sub

    End Class

    Public Class DataGridViewColumn
        Inherits System.Windows.Forms.DataGridViewColumn

        Public Sub New()
        End Sub

        Public Sub New(objCellTemplate As System.Windows.Forms.DataGridViewCell)
            MyBase.New(objCellTemplate)
        End Sub

    End Class

    Public Class DataGridViewTextBoxColumn
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New DataGridViewTextBoxCell())
        End Sub

    End Class

    Public Class DataGridViewCheckBoxColumn
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New DataGridViewCheckBoxCell())
        End Sub

    End Class

    Public Class DataGridViewImageColumn
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New DataGridViewImageCell())
        End Sub

    End Class

    Public Class DataGridViewComboBoxColumn
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New DataGridViewComboBoxCell())
        End Sub

        Private ReadOnly Property ComboBoxCellTemplate As DataGridViewComboBoxCell
            Get
                Return DirectCast(Me.CellTemplate, DataGridViewComboBoxCell)
            End Get
        End Property

        Public Property DataSource As Object
            Get
                Return Me.ComboBoxCellTemplate.DataSource
            End Get
            Set(value As Object)
                Me.ComboBoxCellTemplate.DataSource = value
                Me.ForEachCell(Sub(c) c.DataSource = value)
            End Set
        End Property

        Public Property DisplayMember As String
            Get
                Return Me.ComboBoxCellTemplate.DisplayMember
            End Get
            Set(value As String)
                Me.ComboBoxCellTemplate.DisplayMember = value
                Me.ForEachCell(Sub(c) c.DisplayMember = value)
            End Set
        End Property

        Public Property ValueMember As String
            Get
                Return Me.ComboBoxCellTemplate.ValueMember
            End Get
            Set(value As String)
                Me.ComboBoxCellTemplate.ValueMember = value
                Me.ForEachCell(Sub(c) c.ValueMember = value)
            End Set
        End Property

        Public Property MaxDropDownItems As Integer
            Get
                Return Me.ComboBoxCellTemplate.MaxDropDownItems
            End Get
            Set(value As Integer)
                Me.ComboBoxCellTemplate.MaxDropDownItems = value
            End Set
        End Property

        Public Property DisplayStyleForCurrentCellOnly As Boolean
            Get
                Return Me.ComboBoxCellTemplate.DisplayStyleForCurrentCellOnly
            End Get
            Set(value As Boolean)
                Me.ComboBoxCellTemplate.DisplayStyleForCurrentCellOnly = value
            End Set
        End Property

        Public Property AutoComplete As Boolean
            Get
                Return Me.ComboBoxCellTemplate.AutoComplete
            End Get
            Set(value As Boolean)
                Me.ComboBoxCellTemplate.AutoComplete = value
            End Set
        End Property

        ''' <summary>Applies a setting to the column's cells in the rows already there.</summary>
        Private Sub ForEachCell(objSetting As Action(Of System.Windows.Forms.DataGridViewComboBoxCell))
            If Me.DataGridView Is Nothing Then Return
            For Each objRow As System.Windows.Forms.DataGridViewRow In Me.DataGridView.Rows
                Dim objCell = TryCast(objRow.Cells(Me.Index), System.Windows.Forms.DataGridViewComboBoxCell)
                If objCell IsNot Nothing Then objSetting(objCell)
            Next
        End Sub

    End Class

    Public Interface DataGridViewCell
        Property Value As Object
        ReadOnly Property FormattedValue As Object
        Property ErrorText As String
        Property ToolTipText As String
    End Interface

    Friend Class DataGridViewTextBoxCell
        Inherits System.Windows.Forms.DataGridViewTextBoxCell
        Implements DataGridViewCell

        Private Property Cell_Value As Object Implements DataGridViewCell.Value
            Get
                Return Me.Value
            End Get
            Set(value As Object)
                Me.Value = value
            End Set
        End Property

        Private ReadOnly Property Cell_FormattedValue As Object Implements DataGridViewCell.FormattedValue
            Get
                Return Me.FormattedValue
            End Get
        End Property

        Private Property Cell_ErrorText As String Implements DataGridViewCell.ErrorText
            Get
                Return Me.ErrorText
            End Get
            Set(value As String)
                Me.ErrorText = value
            End Set
        End Property

        Private Property Cell_ToolTipText As String Implements DataGridViewCell.ToolTipText
            Get
                Return Me.ToolTipText
            End Get
            Set(value As String)
                Me.ToolTipText = value
            End Set
        End Property

    End Class

    Friend Class DataGridViewCheckBoxCell
        Inherits System.Windows.Forms.DataGridViewCheckBoxCell
        Implements DataGridViewCell

        Private Property Cell_Value As Object Implements DataGridViewCell.Value
            Get
                Return Me.Value
            End Get
            Set(value As Object)
                Me.Value = value
            End Set
        End Property

        Private ReadOnly Property Cell_FormattedValue As Object Implements DataGridViewCell.FormattedValue
            Get
                Return Me.FormattedValue
            End Get
        End Property

        Private Property Cell_ErrorText As String Implements DataGridViewCell.ErrorText
            Get
                Return Me.ErrorText
            End Get
            Set(value As String)
                Me.ErrorText = value
            End Set
        End Property

        Private Property Cell_ToolTipText As String Implements DataGridViewCell.ToolTipText
            Get
                Return Me.ToolTipText
            End Get
            Set(value As String)
                Me.ToolTipText = value
            End Set
        End Property

    End Class

    Friend Class DataGridViewImageCell
        Inherits System.Windows.Forms.DataGridViewImageCell
        Implements DataGridViewCell

        ''' <summary>A resource handle shows as its image.</summary>
        Protected Overrides Function GetFormattedValue(objValue As Object, intRowIndex As Integer, ByRef objCellStyle As System.Windows.Forms.DataGridViewCellStyle,
                                                       objValueTypeConverter As System.ComponentModel.TypeConverter, objFormattedValueTypeConverter As System.ComponentModel.TypeConverter,
                                                       enmContext As System.Windows.Forms.DataGridViewDataErrorContexts) As Object
            Dim objHandle As Gizmox.WebGUI.Common.Resources.ResourceHandle = TryCast(objValue, Gizmox.WebGUI.Common.Resources.ResourceHandle)
            If objHandle IsNot Nothing Then Return objHandle.ToImage()
            Return MyBase.GetFormattedValue(objValue, intRowIndex, objCellStyle, objValueTypeConverter, objFormattedValueTypeConverter, enmContext)
        End Function

        Private Property Cell_Value As Object Implements DataGridViewCell.Value
            Get
                Return Me.Value
            End Get
            Set(value As Object)
                Me.Value = value
            End Set
        End Property

        Private ReadOnly Property Cell_FormattedValue As Object Implements DataGridViewCell.FormattedValue
            Get
                Return Me.FormattedValue
            End Get
        End Property

        Private Property Cell_ErrorText As String Implements DataGridViewCell.ErrorText
            Get
                Return Me.ErrorText
            End Get
            Set(value As String)
                Me.ErrorText = value
            End Set
        End Property

        Private Property Cell_ToolTipText As String Implements DataGridViewCell.ToolTipText
            Get
                Return Me.ToolTipText
            End Get
            Set(value As String)
                Me.ToolTipText = value
            End Set
        End Property

    End Class

    Public Class DataGridViewComboBoxCell
        Inherits System.Windows.Forms.DataGridViewComboBoxCell
        Implements DataGridViewCell

        Private Property Cell_Value As Object Implements DataGridViewCell.Value
            Get
                Return Me.Value
            End Get
            Set(value As Object)
                Me.Value = value
            End Set
        End Property

        Private ReadOnly Property Cell_FormattedValue As Object Implements DataGridViewCell.FormattedValue
            Get
                Return Me.FormattedValue
            End Get
        End Property

        Private Property Cell_ErrorText As String Implements DataGridViewCell.ErrorText
            Get
                Return Me.ErrorText
            End Get
            Set(value As String)
                Me.ErrorText = value
            End Set
        End Property

        Private Property Cell_ToolTipText As String Implements DataGridViewCell.ToolTipText
            Get
                Return Me.ToolTipText
            End Get
            Set(value As String)
                Me.ToolTipText = value
            End Set
        End Property

    End Class

End Namespace
