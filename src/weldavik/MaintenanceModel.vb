' Holds the maintenance model's data in fixed arrays: a state-by-state matrix, per-state strategy
' names, costs and recovery levels, result figures, and a few settings. Each property wraps one
' slice of an array whose first dimension is fixed at 0, or picks a row, such as row 1 of dob1_r
' for rLCC. Some getters filter on read: p hides entries below the diagonal, r相対費用 forces state 0
' to zero, and the cost and recovery-level getters return -1 when the strategy name is blank or
' "放置". Setters always store the raw value.
Namespace weldavik
Public Class MaintenanceModel
    Inherits System.Windows.Forms.Panel
    ''' <summary>
    ''' Arrays are declared with these as upper bounds, giving states 0 to 9 and strategy slots 0 to
    ''' 5; a larger index raises IndexOutOfRangeException.
    ''' </summary>
    Public Const StateLimit As Integer = 9
    Public Const StrategyLimit As Integer = 5 'StrategyLimit：補修戦略数
    Private dob_p(0, StateLimit, StateLimit) As Double
    Private str_b(0, StateLimit, StrategyLimit) As String
    Private dob_b(0, StateLimit, StrategyLimit) As Double
    Private int_b(0, StateLimit, StrategyLimit) As Integer
    Private str_r(2, StateLimit) As String
    Private dob_r(0) As Double
    Private dob1_r(1, StateLimit) As Double
    Private int_o(1) As Integer
    Private str_o(1) As String


    ''' <summary>
    ''' As the default property, p is read as model(i, j), and it reads back as an upper-triangular
    ''' matrix.
    ''' </summary>
    Default Public Property p(ByVal i As Integer, ByVal j As Integer) As Double
        Get
            ' Entries below the diagonal always read as 0, even if set: after p(3, 2) = 0.4,
            ' reading p(3, 2) still gives 0.
            If i <= j Then
                p = dob_p(0, i, j)
            Else
                p = 0
            End If
        End Get
        Set(ByVal Value As Double)
            dob_p(0, i, j) = Value
        End Set

    End Property
    Public Property b戦略名(ByVal i As Integer, ByVal j As Integer) As String
        Get
            b戦略名 = str_b(0, i, j)
        End Get
        Set(ByVal Value As String)
            str_b(0, i, j) = Value
        End Set
    End Property
    Public Property b補修費(ByVal i As Integer, ByVal j As Integer) As Double
        Get
            ' A blank or "放置" name makes the cost read -1, whatever value was stored, so -1 marks
            ' a slot with no usable strategy.
            If b戦略名(i, j) = "" Then
                b補修費 = -1
            ElseIf b戦略名(i, j) = "放置" Then
                b補修費 = -1
            Else
                b補修費 = dob_b(0, i, j)
            End If
        End Get
        Set(ByVal Value As Double)
            dob_b(0, i, j) = Value
        End Set
    End Property
    Public Property b回復水準(ByVal i As Integer, ByVal j As Integer) As Integer
        Get
            If b戦略名(i, j) = "" Then
                b回復水準 = -1
            ElseIf b戦略名(i, j) = "放置" Then
                b回復水準 = -1
            Else
                b回復水準 = int_b(0, i, j)
            End If
        End Get
        Set(ByVal Value As Integer)
            int_b(0, i, j) = Value
        End Set
    End Property
    Public Property r平均戦略名(ByVal i As Integer) As String
        Get
            r平均戦略名 = str_r(0, i)
        End Get
        Set(ByVal Value As String)
            str_r(0, i) = Value
        End Set
    End Property
    Public Property r割引戦略名(ByVal i As Integer) As String
        Get
            r割引戦略名 = str_r(1, i)
        End Get
        Set(ByVal Value As String)
            str_r(1, i) = Value
        End Set
    End Property
    Public Property r平均費用() As Double
        Get
            r平均費用 = dob_r(0)
        End Get
        Set(ByVal Value As Double)
            dob_r(0) = Value
        End Set
    End Property
    Public Property r相対費用(ByVal i As Integer) As Double
        Get
            ' State 0 always reads 0, so a value assigned to r相対費用(0) is stored but never
            ' returned.
            If i = 0 Then
                r相対費用 = 0
            Else
                r相対費用 = dob1_r(0, i)
            End If
        End Get
        Set(ByVal Value As Double)
            dob1_r(0, i) = Value
        End Set
    End Property
    Public Property rLCC(ByVal i As Integer) As Double
        Get
            rLCC = dob1_r(1, i)
        End Get
        Set(ByVal Value As Double)
            dob1_r(1, i) = Value
        End Set
    End Property
    ''' <summary>
    ''' int_o holds the two counts in reversed slots: index 1 is the state count and index 0 is the
    ''' strategy count.
    ''' </summary>
    Public Property o状態数() As Integer
        Get
            o状態数 = int_o(1)
        End Get
        Set(ByVal Value As Integer)
            int_o(1) = Value
        End Set
    End Property
    Public Property o戦略数() As Integer
        Get
            o戦略数 = int_o(0)
        End Get
        Set(ByVal Value As Integer)
            int_o(0) = Value
        End Set
    End Property
    Public Property o補修シナリオ() As String
        Get
            o補修シナリオ = str_o(0)
        End Get
        Set(ByVal Value As String)
            str_o(0) = Value
        End Set
    End Property
    Public Property o選択() As String
        Get
            o選択 = str_o(1)
        End Get
        Set(ByVal Value As String)
            str_o(1) = Value
        End Set
    End Property
End Class
End Namespace
