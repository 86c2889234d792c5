' Row model for a replace table with old text, new text, a regex flag and two per-row action
' buttons. Each text or flag setter stores the value and raises PropertyChanged only when the
' value differs, so a bound table refreshes just that cell.
Imports AntdUI

Friend NotInheritable Class ReplaceRow
    Inherits NotifyProperty

    Private _edt_oldstr As String
    ''' <summary>
    ''' 原始
    ''' </summary>
    Public Property OldStr() As String
        Get
            Return _edt_oldstr
        End Get
        Set(value As String)
            ' VB's = operator treats Nothing and "" as equal strings, so changing "" to Nothing
            ' raises no event.
            If _edt_oldstr = value Then Return
            _edt_oldstr = value
            OnPropertyChanged("OldStr")
        End Set
    End Property

    Private _edt_newstr As String
    Public Property NewStr() As String
        Get
            Return _edt_newstr
        End Get
        Set(value As String)
            If _edt_newstr = value Then Return
            _edt_newstr = value
            OnPropertyChanged("NewStr")
        End Set
    End Property

    Private _isreg As Boolean
    Public Property IsReg() As Boolean
        Get
            Return _isreg
        End Get
        Set(value As Boolean)
            If _isreg = value Then Return
            _isreg = value
            OnPropertyChanged("IsReg")
        End Set
    End Property

    Public Sub New(oldText As String, newText As String, useRegex As Boolean, pageIndex As Integer, title As String)
        OldStr = oldText
        NewStr = newText
        IsReg = useRegex
        ' Assigning the field directly skips the Buttons change notification during construction.
        _btns = New CellLink() {New CellButton("decrypt", "查看", TTypeMini.Primary), New CellButton("copy", "复制", TTypeMini.Error)}
    End Sub

    Private _btns As CellLink()
    Public Property Buttons() As CellLink()
        Get
            Return _btns
        End Get
        Set(ByVal value As CellLink())
            ' Unlike the other setters, this one notifies even when the same array is assigned
            ' again.
            _btns = value
            OnPropertyChanged("Buttons")
        End Set
    End Property

End Class
