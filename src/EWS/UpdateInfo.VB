Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace EWS
    
    <System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class UpdateInfo
        
        Private urlField As String
        
        Private isAvailableField As Boolean
        
        Private newVersionField As String
        
        '''<remarks/>
        Public Property Url() As String
            Get
                Return Me.urlField
            End Get
            Set
                Me.urlField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsAvailable() As Boolean
            Get
                Return Me.isAvailableField
            End Get
            Set
                Me.isAvailableField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property newVersion() As String
            Get
                Return Me.newVersionField
            End Get
            Set
                Me.newVersionField = value
            End Set
        End Property
    End Class
    
End Namespace
