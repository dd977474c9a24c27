' Stand-in for the notetaker's system framework (namespace Pronto): the connections between
' programs (the dialer and the mail program's contact-data request). It prints what it would dial
' or hand over.
Namespace Pronto.Applications.Connection
    Public Delegate Sub Del_ContactData(ByVal strContactDataPara As String, ByVal strShow As String, ByVal ConnectionDataTyp As Integer, ByRef intProcessState As Integer)

    Public Class AppConnectionDial
        Public Enum enDialTyp
            PhoneCall
            DialTones
            SMS
        End Enum

        Public Shared Sub Dial(ByVal number As String, ByVal text As String, ByVal dialTyp As enDialTyp, ByRef result As Integer)
            Report("dial " & dialTyp.ToString & ": " & number)
            result = 1
        End Sub
    End Class

    Public Class AppConnectionContactData
        Public Enum enContactDataTyp
            contactdatatypMail
            contactdatatypMailTo
            contactdatatypMailCC
            contactdatatypMailBCC
        End Enum

        Private Shared m_Registered As Del_ContactData

        Public Shared Sub RegisterContactData(ByVal handler As Del_ContactData)
            m_Registered = handler
        End Sub

        ''' <summary>The mail program's side: asks the registered address book for contact data.</summary>
        Public Shared Function RequestContactData(ByVal para As String, ByVal show As String, ByVal dataTyp As enContactDataTyp) As Integer
            Dim state As Integer = 0
            If m_Registered IsNot Nothing Then m_Registered.Invoke(para, show, dataTyp, state)
            Return state
        End Function

        ''' <summary>The address book's answer to the mail program.</summary>
        Public Shared Sub ContactData(ByVal data As String, ByVal show As String, ByVal dataTyp As enContactDataTyp, ByRef result As Integer)
            Report("mail " & dataTyp.ToString & ": " & data & " (" & show & ")")
            result = 1
        End Sub
    End Class
End Namespace
