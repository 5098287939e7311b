Imports System.Runtime.Serialization

''' <summary>
''' Base for the application's own exceptions; each constructor only forwards its arguments to
''' ApplicationException, so the base type keeps the message, the inner exception and the serialized
''' state.
''' </summary>
Public Class ApplicationBaseException
    Inherits ApplicationException

    Public Sub New(ByVal exceptionMessage As String)
        MyBase.New(exceptionMessage)
    End Sub

    Public Sub New(ByVal exceptionMessage As String, ByVal innerException As Exception)
        MyBase.New(exceptionMessage, innerException)
    End Sub

    ''' <summary>
    ''' Deserialization constructor, used when an instance is rebuilt from a SerializationInfo.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

End Class

''' <summary>
''' Raised for bad configuration; the parameterless form supplies the fixed message "Invalid
''' Configuration".
''' </summary>
Public Class InvalidConfigurationException
    Inherits ApplicationBaseException

    Public Sub New()
        MyBase.New("Invalid Configuration")
    End Sub

    Public Sub New(ByVal exceptionMessage As String)
        MyBase.New(exceptionMessage)
    End Sub

    Public Sub New(ByVal exceptionMessage As String, ByVal innerException As Exception)
        MyBase.New(exceptionMessage, innerException)
    End Sub

    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

End Class
