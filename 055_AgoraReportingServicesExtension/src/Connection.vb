' Wraps the provider connection as a Reporting Services connection extension, and most members
' pass straight through to the base class. The server sets the connection string and credentials,
' calls Open, and then obtains commands through CreateCommand. CreateCommand ties each Command to
' this instance, which lets its ExecuteReader hand this Connection to the readers. Open rethrows a
' failure as a plain Exception whose message starts with a fixed line.
Option Strict On
Option Explicit On

Public Class Connection : Inherits Agora.DataProvider.LsAgConnection
    Implements Microsoft.ReportingServices.DataProcessing.IDbConnectionExtension

    ''' <summary>
    ''' LocalizedName returns this text unchanged.
    ''' </summary>
    Private mLocalizedName As String = "Fenteno Data Provider Extension for Microsoft Reporting Services"
    Private mImpersonate As String = ""

    Public Function BeginTransaction() As Microsoft.ReportingServices.DataProcessing.IDbTransaction Implements Microsoft.ReportingServices.DataProcessing.IDbConnectionExtension.BeginTransaction
        ' DirectCast needs the base transaction object to implement the Reporting Services
        ' transaction interface too, or it throws InvalidCastException.
        Return DirectCast(MyBase.BeginTransaction(), Microsoft.ReportingServices.DataProcessing.IDbTransaction)
    End Function

    Public Sub Close() Implements Microsoft.ReportingServices.DataProcessing.IDbConnectionExtension.Close
        MyBase.Close()
    End Sub

    Public Property ConnectionString() As String Implements Microsoft.ReportingServices.DataProcessing.IDbConnectionExtension.ConnectionString
        Get
            Return MyBase.ConnectionString
        End Get
        Set(ByVal value As String)
            MyBase.ConnectionString = value
        End Set
    End Property

    Public ReadOnly Property ConnectionTimeout() As Integer Implements Microsoft.ReportingServices.DataProcessing.IDbConnectionExtension.ConnectionTimeout
        Get
            Return MyBase.ConnectionTimeout
        End Get

    End Property

    Public Function CreateCommand() As Microsoft.ReportingServices.DataProcessing.IDbCommand Implements Microsoft.ReportingServices.DataProcessing.IDbConnectionExtension.CreateCommand
        ' Passing Me makes this instance the command's base connection, and ExecuteReader later
        ' casts it back to Connection.
        Dim DbCommand As New Agora.ReportingServices.Extension.Command(Me)
        Return DbCommand
    End Function

    Public Sub Open() Implements Microsoft.ReportingServices.DataProcessing.IDbConnectionExtension.Open
        Try
            MyBase.Open()
        Catch ex As Exception
            ' The message becomes "Error opening connection ...", then a line break, then the
            ' provider's text. The original exception type is not kept.
            Dim blurb As String = "Error opening connection ..." & vbCrLf & ex.Message
            Throw New Exception(blurb)
        End Try
    End Sub

    Public WriteOnly Property Impersonate() As String Implements Microsoft.ReportingServices.DataProcessing.IDbConnectionExtension.Impersonate
        Set(ByVal value As String)
            mImpersonate = value
        End Set
    End Property

    Public Property IntegratedSecurity() As Boolean Implements Microsoft.ReportingServices.DataProcessing.IDbConnectionExtension.IntegratedSecurity
        Get
            Return MyBase.IntegratedSecurity
        End Get
        Set(ByVal value As Boolean)
            MyBase.IntegratedSecurity = value
        End Set
    End Property

    Public WriteOnly Property Password() As String Implements Microsoft.ReportingServices.DataProcessing.IDbConnectionExtension.Password
        Set(ByVal value As String)
            ' Password and UserName are only forwarded to the base connection, and nothing here
            ' can read them back.
            MyBase.Password = value
        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements Microsoft.ReportingServices.DataProcessing.IDbConnectionExtension.UserName
        Set(ByVal value As String)
            MyBase.Username = value
        End Set
    End Property

    Public ReadOnly Property LocalizedName() As String Implements Microsoft.ReportingServices.DataProcessing.IDbConnectionExtension.LocalizedName
        Get
            Return mLocalizedName
        End Get
    End Property

    Public Sub SetConfiguration(ByVal configuration As String) Implements Microsoft.ReportingServices.DataProcessing.IDbConnectionExtension.SetConfiguration

    End Sub

    ''' <summary>
    ''' Overloads is needed because the base class has its own Dispose. This method meets the
    ''' interface contract by calling that one.
    ''' </summary>
    Public Overloads Sub Dispose() Implements Microsoft.ReportingServices.DataProcessing.IDbConnectionExtension.Dispose
        MyBase.Dispose()
    End Sub

End Class
