' Stand-in for ActiveDs (the ADSI type library, activeds.tlb): the types AdminTool names, with the
' members it calls. The security descriptor classes hold a descriptor's parts; the
' System.DirectoryServices stand-in reads them from and writes them to the directory.
Imports System.Collections
Imports System.Runtime.InteropServices

Namespace ActiveDs

    ''' <summary>
    ''' The ADSI enum also defines generic and other rights; this stub has only these values, so
    ''' code naming any other right will not build.
    ''' </summary>
    Public Enum ADS_RIGHTS_ENUM
        ADS_RIGHT_DS_CREATE_CHILD = &H1
        ADS_RIGHT_DS_DELETE_CHILD = &H2
        ADS_RIGHT_DS_LIST_CONTENTS = &H4
        ADS_RIGHT_DS_SELF = &H8
        ADS_RIGHT_DS_READ_PROP = &H10
        ADS_RIGHT_DS_WRITE_PROP = &H20
        ADS_RIGHT_DS_CONTROL_ACCESS = &H100
        ADS_RIGHT_DELETE = &H10000
        ADS_RIGHT_READ_CONTROL = &H20000
        ADS_RIGHT_WRITE_DAC = &H40000
        ADS_RIGHT_WRITE_OWNER = &H80000
    End Enum

    Public Interface IADsLargeInteger
        Property HighPart As Integer
        Property LowPart As Integer
    End Interface

    ''' <summary>A 64-bit directory value split in two halves, as ADSI gives it.</summary>
    <ComVisible(True)>
    Public Class LargeInteger
        Implements IADsLargeInteger
        Public Property HighPart As Integer Implements IADsLargeInteger.HighPart
        Public Property LowPart As Integer Implements IADsLargeInteger.LowPart

        Public Sub New()
        End Sub

        ''' <summary>
        ''' ADSI's LargeInteger has only the two halves. This stub adds this constructor and
        ''' ToInt64, which split and rejoin a 64-bit value: &amp;H180000000 gives HighPart 1 and
        ''' LowPart -2147483648.
        ''' </summary>
        Public Sub New(ByVal value As Long)
            HighPart = CInt(value >> 32)
            LowPart = CInt(value And &HFFFFFFFFL Xor If((value And &H80000000L) <> 0, &HFFFFFFFF00000000L, 0L))
        End Sub

        Public Function ToInt64() As Long
            Return (CLng(HighPart) << 32) Or (CLng(LowPart) And &HFFFFFFFFL)
        End Function
    End Class

    Public Interface IADsSecurityDescriptor
        Property DiscretionaryAcl As Object
        Property Owner As String
        Property Group As String
        Property Control As Integer
        Property Revision As Integer
    End Interface

    Public Class SecurityDescriptor
        Implements IADsSecurityDescriptor
        Public Property DiscretionaryAcl As Object = New AccessControlList() Implements IADsSecurityDescriptor.DiscretionaryAcl
        Public Property Owner As String Implements IADsSecurityDescriptor.Owner
        Public Property Group As String Implements IADsSecurityDescriptor.Group
        Public Property Control As Integer Implements IADsSecurityDescriptor.Control
        Public Property Revision As Integer = 1 Implements IADsSecurityDescriptor.Revision
    End Class

    Public Class AccessControlList
        Implements IEnumerable

        Friend ReadOnly Aces As New List(Of AccessControlEntry)

        Public ReadOnly Property AceCount As Integer
            Get
                Return aces.Count
            End Get
        End Property

        Public Sub AddAce(ByVal ace As Object)
            aces.Add(CType(ace, AccessControlEntry))
        End Sub

        ''' <summary>Removes the entry given, or the first one equal to it in every field.</summary>
        Public Sub RemoveAce(ByVal ace As Object)
            Dim a As AccessControlEntry = CType(ace, AccessControlEntry)
            If Not aces.Remove(a) Then
                Dim same = aces.FindIndex(Function(x) x.SameAs(a))
                If same < 0 Then Throw New COMException("La entrada no está en la lista", &H80005008)
                aces.RemoveAt(same)
            End If
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return aces.ToArray().GetEnumerator()
        End Function
    End Class

    <ProgId("AccessControlEntry")>
    Public Class AccessControlEntry
        Public Property Trustee As String
        Public Property AccessMask As Integer
        Public Property AceType As Integer
        Public Property AceFlags As Integer
        Public Property Flags As Integer
        Public Property ObjectType As String
        Public Property InheritedObjectType As String

        Friend Function SameAs(ByVal o As AccessControlEntry) As Boolean
            Return String.Equals(Trustee, o.Trustee, StringComparison.OrdinalIgnoreCase) AndAlso AccessMask = o.AccessMask _
                AndAlso AceType = o.AceType AndAlso AceFlags = o.AceFlags AndAlso Flags = o.Flags _
                AndAlso String.Equals(ObjectType, o.ObjectType, StringComparison.OrdinalIgnoreCase) _
                AndAlso String.Equals(InheritedObjectType, o.InheritedObjectType, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    Public Interface IADsUser
        Property AccountDisabled As Boolean
    End Interface

End Namespace
