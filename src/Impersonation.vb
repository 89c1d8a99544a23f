Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Security.Permissions
Imports System.Security.Authentication

''' <summary>
''' Holds one impersonation at a time; EndImpersonation returns to the original identity, and
''' ImpersonationActive is True only between a successful start and that call.
''' </summary>
Public Class Impersonation
    'declaraciones de API "unmanaged"

    Private Declare Function LogonUserA Lib "advapi32.dll" (ByVal lpszUsername As [String], ByVal lpszDomain As [String], ByVal lpszPassword As [String], ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, ByRef phToken As IntPtr) As Integer
    Private Declare Auto Function DuplicateToken Lib "advapi32.dll" (ByVal ExistingTokenHandle As IntPtr, ByVal ImpersonationLevel As SECURITY_IMPERSONATION_LEVEL, ByRef DuplicateTokenHandle As IntPtr) As Integer
    Private Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal handle As IntPtr) As Long
    'enumeraciones y constantes

    Private Const LOGON32_LOGON_INTERACTIVE As Integer = 2
    Private Const LOGON32_PROVIDER_DEFAULT As Integer = 0
    ''' <summary>
    ''' These values are passed straight to DuplicateToken, so they must keep the Win32 numbering.
    ''' </summary>
    Private Enum SECURITY_IMPERSONATION_LEVEL As Integer
        SecurityAnonymous = 0
        SecurityIdentification = 1
        SecurityImpersonation = 2
        SecurityDelegation = 3
    End Enum
    'variables privadas

    Private m_oImpersonationContext As WindowsImpersonationContext
    Private m_oIdentity As WindowsIdentity
    Private m_bImpersonationActive As Boolean
    'propiedades

    Public ReadOnly Property ImpersonationActive() As Boolean
        Get
            Return m_bImpersonationActive
        End Get
    End Property
    'metodos

    Public Function StartImpersonation(ByVal sUserName As String, ByVal sDomain As String, ByVal sPassword As String) As Boolean
        Dim bReturnValue As Boolean = False
        'se puede usar un objeto SecureString
        Dim phToken As IntPtr = IntPtr.Zero
        Dim phDupToken As IntPtr = IntPtr.Zero
        Dim oWI As WindowsIdentity
        If String.IsNullOrEmpty(sUserName) Then
            Throw New ArgumentException("UserName may not be MULL or String.Empty")
            'no hay soporte para parametros opcionales
        End If
        ' Only an empty string is replaced; Nothing is passed to LogonUserA unchanged.
        If sDomain = String.Empty Then
            'se tratará al usuario como si estuviera en el dominio local
            ' - Si hay otro dominio conocido, puede asignarlo también.
            sDomain = Environment.MachineName
        End If
        Try
            Dim sAux As String
            ' A nonzero result means success. On failure an AuthenticationException carries the
            ' Win32 error code instead of returning False.
            If LogonUserA(sUserName, sDomain, sPassword, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, phToken) <> 0 Then
                'si se vamos a usar en local el impersonation de windows no hay problema
                'pero si va a cruzar maquinas añadir las siguientes lineas
                If DuplicateToken(phToken, SECURITY_IMPERSONATION_LEVEL.SecurityImpersonation, phDupToken) <> 0 Then
                    'ahora si se puede empezar a realizar el impersonation
                    oWI = New WindowsIdentity(phDupToken)
                    EndImpersonation()
                    m_oImpersonationContext = oWI.Impersonate()
                    m_oIdentity = oWI
                    ' The function returns False without throwing only if Impersonate gives
                    ' Nothing.
                    If m_oImpersonationContext IsNot Nothing Then
                        m_bImpersonationActive = True
                        bReturnValue = True
                    End If
                Else
                    sAux = String.Format("DuplicateToken failed (rc={0})", Marshal.GetLastWin32Error())
                    Throw New AuthenticationException(sAux)
                End If
            Else
                sAux = String.Format("LogonUser failed (rc={0})", Marshal.GetLastWin32Error())
                Throw New AuthenticationException(sAux)
            End If
        Finally
            'liberar todos los handles
            If Not phDupToken.Equals(IntPtr.Zero) Then
                CloseHandle(phDupToken)
                phDupToken = IntPtr.Zero
            End If
            If Not phToken.Equals(IntPtr.Zero) Then
                CloseHandle(phToken)
                phToken = IntPtr.Zero
            End If
        End Try
        Return bReturnValue
    End Function
    Public Sub EndImpersonation()
        ' Calling this again, or without an active impersonation, does nothing.
        If (m_oImpersonationContext IsNot Nothing AndAlso m_bImpersonationActive) Then
            ' Undo comes before Dispose so the thread is back on its original identity before the
            ' context is released.
            m_oImpersonationContext.Undo()
            'libera tod el contexto
            m_oImpersonationContext.Dispose()
            'se vuelve com Nothing
            m_oImpersonationContext = Nothing
            'reset  de las variables privadas
            m_bImpersonationActive = False
        End If
        ' The identity holding the duplicated token is released once it is no longer in use.
        If m_oIdentity IsNot Nothing Then
            m_oIdentity.Dispose()
            m_oIdentity = Nothing
        End If
    End Sub
End Class
