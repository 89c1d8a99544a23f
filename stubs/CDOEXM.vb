' Stand-in for CDOEXM (CDO for Exchange Management, Exchange 2003): the two interfaces that
' AdminTool reaches through a directory object's NativeObject. The ADSI object of the
' System.DirectoryServices stand-in implements them over the mailbox attributes in the directory.
Namespace CDOEXM

    Public Interface IMailboxStore
        Sub CreateMailbox(ByVal HomeMDBURL As String)
        Sub MoveMailbox(ByVal HomeMDBURL As String)
        Sub DeleteMailbox()
    End Interface

    Public Interface IExchangeMailbox
        Property MailboxRights As Object
    End Interface

End Namespace
