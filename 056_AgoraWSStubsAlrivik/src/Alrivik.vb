' Declares the callback signatures for the asynchronous completion events of a SOAP web service
' client, one delegate for each operation name. Each delegate takes the raising object and that
' operation's own event-arguments type. Option Strict Off permits late binding and implicit
' narrowing conversions in this file.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' The GeneratedCode attribute marks each declaration as emitted by the wsdl tool.
''' </summary>
<System.CodeDom.Compiler.GeneratedCode("wsdl", "2.0.50727.42")> _
Public Delegate Sub VersionFentenoBaseCompletedEventHandler(ByVal sender As Object, ByVal e As VersionFentenoBaseCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCode("wsdl", "2.0.50727.42")> _
Public Delegate Sub VersionBuildCompletedEventHandler(ByVal sender As Object, ByVal e As VersionBuildCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCode("wsdl", "2.0.50727.42")> _
Public Delegate Sub UserSingleSignOnHashCompletedEventHandler(ByVal sender As Object, ByVal e As UserSingleSignOnHashCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCode("wsdl", "2.0.50727.42")> _
Public Delegate Sub UserRemoteSecurityGroupListGetCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityGroupListGetCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCode("wsdl", "2.0.50727.42")> _
Public Delegate Sub UserRemoteSecurityListGetCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityListGetCompletedEventArgs)

''' <summary>
''' A handler must match this signature exactly, taking the concrete arguments type rather than
''' plain EventArgs.
''' </summary>
<System.CodeDom.Compiler.GeneratedCode("wsdl", "2.0.50727.42")> _
Public Delegate Sub UserValidateCompletedEventHandler(ByVal sender As Object, ByVal e As UserValidateCompletedEventArgs)
