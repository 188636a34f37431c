Option Strict On
Option Explicit On 
Imports System
Imports System.Threading
Imports System.Text
Imports System.ComponentModel
Imports System.Diagnostics

#Region "DataSet/DataLink interface related Classes 1/3"


#Region "Sub-Connections related classes"
<Serializable()> Friend Class csAlriVikubConnectionProductThreadtem

    Public ThreadSessionID As String
    ''' <summary>
    ''' Short caps this at 32767.
    ''' </summary>
    Public CurrentIndex As Short
    Public AutoRelease As Boolean                '//used when get or release temp session from AlriVikubConnectionPool

End Class

<Serializable()> Friend Class csAlriVikubConnectionPoolItem

    Public Active As Boolean
    Public ID As Short
    Public ThreadSessionID As String

    Public Index As Integer = 0
    ''' <summary>
    ''' Created with the pool item, so db is never Nothing unless reassigned.
    ''' </summary>
    Public db As New csConnectionDetails
    Public ProductCode As String

    Public ParentConIndex As Short                         '//backreference
    Public ParentEngine As csEngineConstants.LS_CONNECTION
    Public ParentIndex As Short = 0

    Public DatabaseCodePage As Integer
    Public DatabaseCodePageName As String    '//encoding pagename
    Public DatabaseCodePageConvertionRequired As Boolean

End Class

#End Region

#Region "Agora session security products Mapping  related classes"
<Serializable()> Friend Class csUserSessionProductControlTagValue
    Public Code As String
    Public Value As String
End Class

<Serializable()> Friend Class csUserSessionProductMapping
    Public SecurityEnabled As Boolean
    Public UserID As String

    Public UserName As String             'in memory only
    ''' <summary>
    ''' Starts as "" rather than Nothing, unlike the other strings in this class.
    ''' </summary>
    Public UserToken As String = ""       'in memory only (ussually used to pass session table unique entry index blob key)
    Public AdditionalOther As String      'only used when gain product from a mapping source (in memory only) 
    Friend AdditionalPassword As String   'only used when gain product from a mapping source (in memory only) 

End Class

<Serializable()> Friend Class csUserSessionProductItem
    Public Code As String
    Public Description As String
    Public IsPrimary As Boolean

    Friend AccessDenied As Boolean
    Friend DemoMode As Boolean

    Public LogonDone As Boolean    '//this is implemented in order to know which main connection in a cluster mode was connected
    ''' <summary>
    ''' Created with the item, so a new product never has Nothing for ControlTags or Mapping.
    ''' </summary>
    Public ControlTags As New csUserSessionProductControlTagList
    Public Mapping As New csUserSessionProductMapping

    'source table denied for use (secondary tables)
    '+1150426 moved from csusersessionIteem
    Friend TablesDeniedAccessInternalCode As String
    Friend UserOptions As String
    ''' <summary>
    ''' Not allocated here, so it stays Nothing until an array is assigned; check for Nothing before
    ''' indexing or reading its length.
    ''' </summary>
    Public TransLimitAll() As Integer
    Public TransLimit As Integer

    '+1160316
    Public SuperFieldInitializedList As String = ""
End Class

#End Region

#Region "Agora session objects related classes"

<Serializable()> Friend Class csUserSessionItem
    ''' <summary>
    ''' A new item counts as inactive until this is set.
    ''' </summary>
    Public Active As Boolean = False        '20080515
    Public SessionInReused As Boolean       '//used when agora engine control object was marked as free and instance can be reused by a new object (previous logoff and disposce was called or a new instance was created with same parameters) 
    Public SessionWasCloned As Boolean      '//vserver 20120203
    Public Index As Integer
    Public SessionID As String
    Public SessionIdLogon As Decimal        '20080323 for empty tempPool search 
    Public UserHash As String
    Public UserCode As String
    Public UserName As String
    Public UserTokenDataLinkSpecific As String = ""
    Friend UserPassword As String                   'in memory only - encrypted
    Public IsAdmin As Boolean
    Public UserProfileCode As String
    Public SqlSessionId As String
    Public SqlSessionIdDead As String         '20080507 security issue: after logoff with keep session alive
    ''' <summary>
    ''' Unassigned Date fields stay at Date.MinValue, so an elapsed-time check against one sees a
    ''' very large span.
    ''' </summary>
    Public LogonDateTime As Date
    Public UseDateTime As Date '//last use
    Public LastActivity As Date '//20120108 last activity is used while engine is in active events (IsEventActive) status to keep session open 
    ''' <summary>
    ''' Zero until set.
    ''' </summary>
    Public TimeOutMinutes As Integer
    Public Language As csEngineConstants.LS_LANGUAGE = csEngineConstants.LS_LANGUAGE.ENGLISH
    ''' <summary>
    ''' Created with the session, so a new session never has Nothing for Product.
    ''' </summary>
    Public Product As New csUserSessionProductList

    Public LogonDone As Boolean = False  '//Agora agora engine Logon() was completed without errors and no dated pending tasks has to be done
    Public EventIsActive As Boolean = False '20120108 tr to keep database session active if this instance is used into a event (if was required to logoff) 
End Class

#End Region

#End Region
