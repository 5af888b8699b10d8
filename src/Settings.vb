Option Explicit On 
Option Strict On

Imports System
Imports System.Xml.Serialization

''' <summary>
''' Serialized with XmlSerializer, so settings must stay public fields.
''' </summary>
Public Class Settings
    ' settings (will be all public appropriately)
    <XmlElement()> Public WindowState As Integer
    <XmlElement()> Public Location As String
    <XmlElement()> Public LastCommand As String

End Class
