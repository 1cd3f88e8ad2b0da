' Stand-in for GrapeCity El Tabelle (MultiRowSheet grid), only the members MT0322 calls.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.GrapeCity.Win.ElTabelle
    Public Enum EditType
        EditMode
        [ReadOnly]
    End Enum
    Public Enum MKeyAction
        SelectNextRow
        MoveRight
        MoveLeft
        ShiftTab
        TabRight
        CtrlEnd
        Enter
    End Enum
    Public Enum KeyEventActions
        CloseMessageBox
    End Enum
    Public Enum CellNotifyEvents
        ButtonClick
        CheckBoxClick
    End Enum
    Public Enum MoveStatus
        RightMove
    End Enum

    Public Class MultiRowSheet
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
        Public Event CellNotify(ByVal sender As Object, ByVal e As MCellNotifyEventArgs)
        Public Event EnterEdit(ByVal sender As Object, ByVal e As MEnterEditEventArgs)
        Public Event LeaveCell(ByVal sender As Object, ByVal e As MLeaveCellEventArgs)

        Public Property Data As TemplateData
        Public Property MaxMRows As Integer
        Public ReadOnly Property RowHeaders As MRowHeaders
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property RowFooters As MRowFooters
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property ColumnHeaders As MColumnHeaders
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property MRows As MRowCollection
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property Shortcuts As MShortcuts
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public Property ScrollBars As ScrollBars
        Public Property EditType As EditType
        Public Property Template As Template
        Public Property AlternateMRowColor As Boolean
        Public Property MRowColorPattern As Color()
        Public Property KeepHighlighted As Boolean
        Public Property HighlightEditText As Boolean
        Public Property ExitOnArrows As Boolean
        Public Property AllowUserToAddMRows As Boolean
        Public Property ActiveMRowIndex As Integer
        Public Property ActiveCellKey As String
        Public Property ActivePosition As MPosition
        Public ReadOnly Property ActiveCell As MCell
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal intMRow As Integer, ByVal strCellKey As String) As MCell
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public Sub Clear()
        End Sub
        Public Sub KeyAction(ByVal action As MKeyAction)
        End Sub
    End Class

    Public Class TemplateData
    End Class

    Public Class Template
        Public ReadOnly Property Cells As MTemplateCells
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property ColumnHeaders As MColumnHeaders
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class

    Public Class MTemplateCells                             ' (invented) type of Template.Cells
        Default Public ReadOnly Property Item(ByVal intColumn As Integer, ByVal intRow As Integer) As MCell
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class

    Public Class MCell                                      ' (invented) cell object
        Public Property Editor As Global.GrapeCity.Win.ElTabelle.Editors.Editor
        Public Property Text As String
        Public Property Value As Object
        Public Property Enabled As Boolean
    End Class

    Public Class MColumnHeaders                             ' (invented) type of ColumnHeaders
        Default Public ReadOnly Property Item(ByVal intColumn As Integer, ByVal intRow As Integer) As MHeaderCell
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class

    Public Class MHeaderCell                                ' (invented) header cell
        Public Property Size As Size
        Public Property Value As Object
        Public Property Caption As String
    End Class

    Public Class MRowHeaders                                ' (invented) type of RowHeaders
        Public Property MaxMHeaders As Integer
        Public Function GetColumnWidth(ByVal intColumn As Integer) As Integer
            Throw New NotImplementedException()
        End Function
        Default Public ReadOnly Property Item(ByVal intMRow As Integer, ByVal intRow As Integer, ByVal intColumn As Integer) As MHeaderCell
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class

    Public Class MRowFooters                                ' (invented) type of RowFooters
        Public Property MaxMFooters As Integer
    End Class

    Public Class MRowCollection                             ' (invented) type of MRows
        Default Public ReadOnly Property Item(ByVal intMRow As Integer) As MRow
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class

    Public Class MRow                                       ' (invented) one multi-row
        Public Property BackColor As Color
        Public Property Enabled As Boolean
    End Class

    Public Class MShortcuts                                 ' (invented) type of Shortcuts
        ' The F4 call passes an Integer() (KeyEventActions values); under Option Strict Off that
        ' narrows to MKeyAction(), so one overload is enough for the compiler.
        Public Sub Add(ByVal key As Keys, ByVal actions As MKeyAction())
        End Sub
    End Class

    Public Class MPosition
        Public Sub New(ByVal intMRow As Integer, ByVal intColumn As Integer, ByVal intRow As Integer)
        End Sub
    End Class

    Public Class MCellNotifyEventArgs
        Inherits EventArgs
        Public Property Name As CellNotifyEvents
    End Class
    Public Class MEnterEditEventArgs
        Inherits EventArgs
    End Class
    Public Class MLeaveCellEventArgs
        Inherits EventArgs
        Public Property MoveStatus As MoveStatus
        Public Property Cancel As Boolean
    End Class
End Namespace

Namespace Global.GrapeCity.Win.ElTabelle.Editors
    Public MustInherit Class Editor                         ' (invented) common base of the editors
    End Class
    Public Class ComboBoxEditor
        Inherits Editor
        Public ReadOnly Property Items As System.Collections.IList
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class
    Public Class NumberEditor
        Inherits Editor
        Public Property SpinOnKeys As Boolean
        Public Property Format As NumberFormat
        Public Property DisplayFormat As NumberFormat
    End Class
    Public Class TextEditor
        Inherits Editor
        Public Property LengthAsByte As Boolean
        Public Property MaxLength As Integer
    End Class
    Public Class ButtonEditor
        Inherits Editor
    End Class
    Public Class NumberFormat
        Public Sub New(ByVal strFormat As String)
        End Sub
    End Class
End Namespace
