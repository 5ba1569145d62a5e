''' <summary>
''' Carries the parts of one mail message for other code to read: sender, subject, body and
''' character set are plain settable values, while the recipient and attachment lists are read-only
''' references that callers fill in place.
''' </summary>
Public Class SmtpMailMessageClass
    Private mFrom As String
    Public Property From() As String
        Get
            Return mFrom
        End Get
        Set(ByVal value As String)
            mFrom = value
        End Set
    End Property

    Private mTo As List(Of String)
    ''' <summary>
    ''' The brackets are needed because To is a Visual Basic keyword. The first Get creates an empty
    ''' list, so callers can Add without a null check, and every later Get returns that same list.
    ''' </summary>
    Public ReadOnly Property [To]() As List(Of String)
        Get
            If mTo Is Nothing Then mTo = New List(Of String)
            Return mTo
        End Get
    End Property

    Private mCC As List(Of String)
    Public ReadOnly Property CC() As List(Of String)
        Get
            If mCC Is Nothing Then mCC = New List(Of String)
            Return mCC
        End Get
    End Property

    Private mBCC As List(Of String)
    Public ReadOnly Property BCC() As List(Of String)
        Get
            If mBCC Is Nothing Then mBCC = New List(Of String)
            Return mBCC
        End Get
    End Property

    Private mAttachments As List(Of String)
    Public ReadOnly Property Attachments() As List(Of String)
        Get
            If mAttachments Is Nothing Then mAttachments = New List(Of String)
            Return mAttachments
        End Get
    End Property

    Private mSubject As String
    Public Property Subject() As String
        Get
            Return mSubject
        End Get
        Set(ByVal value As String)
            mSubject = value
        End Set
    End Property

    Private mBody As String
    Public Property Body() As String
        Get
            Return mBody
        End Get
        Set(ByVal value As String)
            mBody = value
        End Set
    End Property

    ''' <summary>
    ''' Used unless a caller sets another value; the setter accepts any string, including Nothing,
    ''' without checking it.
    ''' </summary>
    Private mCharSet As String = "iso-2022-jp"
    Public Property CharSet() As String
        Get
            Return mCharSet
        End Get
        Set(ByVal value As String)
            mCharSet = value
        End Set
    End Property
End Class
