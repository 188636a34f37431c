' Holds one scheduled alert: the time it is due, its message text, a numeric identifier and a
' status. The status is kept as a plain Integer and exposed through the StatType enum.
Imports Microsoft.VisualBasic
Imports System


Public Class Alert_Schedule

#Region " Shared FIelds "
    ''' <summary>
    ''' Non-negative values cover pending, OK, waiting and executing. Negative values cover the
    ''' failure cases, with -9 used for a timeout.
    ''' </summary>
    Public Enum StatType
        Is_Pending = 0
        Is_OK = 1
        Is_Waiting = 2
        Is_Executing = 3
        Is_Failed = -1
        Is_Dep_Failed = -2
        Is_Timed_Out = -9
    End Enum
#End Region

#Region " Private Fields "
    Private _TimeScheduled As DateTime
    Private _Message As String
    Private _UID As Double
    Private _Status As Integer

#End Region

#Region " Public Propterties "
    Public Property TimeScheduled() As DateTime
        Get
            Return _TimeScheduled
        End Get
        Set(ByVal value As DateTime)
            _TimeScheduled = value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(ByVal value As String)
            _Message = value
        End Set
    End Property

    Public Property UID() As Double
        Get
            Return _UID
        End Get
        Set(ByVal value As Double)
            _UID = value
        End Set
    End Property

    Public Property Status() As StatType
        Get
            Return CType(_Status, StatType)
        End Get
        Set(ByVal value As StatType)
            _Status = CInt(value)
        End Set
    End Property
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Status is taken as an Integer and stored without a check, so a value outside StatType, such
    ''' as 5, comes back from the Status property as an undefined enum value.
    ''' </summary>
    Public Sub New(ByVal TimeScheduled As DateTime, ByVal Message As String, ByVal Status As Integer, ByVal UID As Double)
        _TimeScheduled = TimeScheduled
        _Message = Message
        _UID = UID
        _Status = Status
    End Sub


#End Region
End Class
