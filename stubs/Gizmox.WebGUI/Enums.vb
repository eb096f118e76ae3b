' Stand-in for the Gizmox.WebGUI web forms framework: enumerations, with the values of their System.Windows.Forms twins.

Namespace Gizmox.WebGUI.Forms

    <Flags>
    Public Enum AnchorStyles
        None = 0
        Top = 1
        Bottom = 2
        Left = 4
        Right = 8
    End Enum

    Public Enum AutoSizeMode
        GrowAndShrink = 0
    End Enum

    Public Enum AutoValidate
        Disable = 0
        EnablePreventFocusChange = 1
        [Event] = 3
    End Enum

    Public Enum BorderStyle
        None = 0
        FixedSingle = 1
        Fixed3D = 2
        Clear = 3
        Dashed = 4
        Dotted = 5
        Flat = 6
        Inset = 7
        [Single] = 8
        Solid = 9
        Threed = 10
        Underline = 11
    End Enum

    ''' <summary>
    ''' Only Checked is named in this stub, while the framework, like Windows Forms, also names
    ''' Unchecked and Indeterminate.
    ''' </summary>
    Public Enum CheckState
        Checked = 1
    End Enum

    Public Enum ColumnHeaderStyle
        Nonclickable = 1
    End Enum

    ''' <summary>
    ''' Only DropDownList is named in this stub, while the framework, like Windows Forms, also has
    ''' Simple and DropDown.
    ''' </summary>
    Public Enum ComboBoxStyle
        DropDownList = 2
    End Enum

    Public Enum DataGridViewAutoSizeColumnMode
        None = 1
        AllCells = 6
        Fill = 16
    End Enum

    Public Enum DataGridViewAutoSizeColumnsMode
        AllCells = 6
    End Enum

    Public Enum DataGridViewAutoSizeRowsMode
        AllCellsExceptHeaders = 6
    End Enum

    Public Enum DataGridViewCellBorderStyle
        [Single] = 1
        None = 4
    End Enum

    Public Enum DataGridViewColumnHeadersHeightSizeMode
        EnableResizing = 0
        DisableResizing = 1
        AutoSize = 2
    End Enum

    Public Enum DataGridViewColumnSortMode
        NotSortable = 0
        Automatic = 1
    End Enum

    Public Enum DataGridViewContentAlignment
        MiddleLeft = 16
        MiddleCenter = 32
    End Enum

    Public Enum DataGridViewEditMode
        EditOnEnter = 0
    End Enum

    Public Enum DataGridViewSelectionMode
        FullRowSelect = 1
        FullColumnSelect = 2
    End Enum

    Public Enum DataGridViewTriState
        [True] = 1
        [False] = 2
    End Enum

    Public Enum DateTimePickerFormat
        Custom = 8
        [Short] = 2
        DdMmYyyy = 9
    End Enum

    Public Enum Day
        Monday = 0
        Saturday = 5
        Sunday = 6
        [Default] = 7
    End Enum

    Public Enum DockStyle
        None = 0
        Top = 1
        Bottom = 2
        Left = 3
        Right = 4
        Fill = 5
    End Enum

    Public Enum FlatStyle
        Flat = 0
        Standard = 2
        System = 3
        [Default] = 4
    End Enum

    Public Enum FormBorderStyle
        None = 0
        FixedSingle = 1
        Fixed3D = 2
        Sizable = 4
        FixedToolWindow = 5
    End Enum

    Public Enum FormStartPosition
        CenterScreen = 1
        CenterParent = 4
    End Enum

    Public Enum HorizontalAlignment
        Left = 0
        Right = 1
        Center = 2
    End Enum

    Public Enum ImageLayout
        None = 0
        Center = 2
        Stretch = 3
    End Enum

    Public Enum RightToLeft
        No = 0
        Yes = 1
    End Enum

    Public Enum ScrollBars
        None = 0
        Vertical = 2
        Both = 3
    End Enum

    Public Enum SelectionMode
        One = 1
        MultiSimple = 2
        MultiExtended = 3
    End Enum

    Public Enum SizeType
        Percent = 2
    End Enum

    Public Enum TextImageRelation
        TextBeforeImage = 8
    End Enum

    Public Enum ListViewColumnType
        TextBox = 0
        Control = 1
    End Enum

End Namespace
