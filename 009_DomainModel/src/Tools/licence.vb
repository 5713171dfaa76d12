Imports Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Imports System.IO
Imports Telbebex.Common
Imports ECommerceProExceptions


Namespace Tools
''' <summary>
''' Keeps the encrypted licence entries from serv.lpk in shared state and checks hosts against them.
''' Hosts are encoded with ConvertSp and then encrypted, so the check compares encrypted text rather
''' than decrypting each entry.
''' </summary>
Public Class Licence

    ''' <summary>
    ''' Shared across the whole process. It stays Nothing until rDom runs, and reading
    ''' Domains.Length before then throws.
    ''' </summary>
    Private Shared _domains As String()
    Public Shared Property Domains() As String()
        Get

            Return _domains
        End Get

        Set(ByVal value As String())
            _domains = value
        End Set
    End Property
    Public Shared ReadOnly Property DomainNames() As String()
        Get
            ' Each entry is decrypted and then decoded with ConvertOp, so one malformed entry
            ' makes the whole property throw.
            Dim Names As String() = New String(Domains.Length - 1) {}

            Dim idx As Integer
            idx = 0
            For Each Name As String In Domains

                Names(idx) = ConvertOp(Crypto.DecryptText(Name))
                idx = idx + 1
            Next

            Return Names
        End Get
    End Property

    ''' <summary>
    ''' Each character becomes its code plus its index, written as three digits. For example, "ab"
    ''' becomes "097099" (97+0, then 98+1). A code plus index above 999 yields four digits, which
    ''' ConvertOp cannot split back.
    ''' </summary>
    Public Shared Function ConvertSp(ByVal input As String) As String
        Dim output As String = String.Empty

        For i As Integer = 0 To input.Length - 1
            output &= Format(Asc(input(i)) + i, "000")
        Next
        Return output
    End Function
    ''' <summary>
    ''' This is the inverse of ConvertSp. The input is cut into three-digit groups and each group's
    ''' index is subtracted, so "097099" becomes "ab". A length that is not a multiple of 3 throws
    ''' LicenceDataException. A non-numeric group makes CInt throw instead.
    ''' </summary>
    Public Shared Function ConvertOp(ByVal input As String) As String
        Dim response As String
        Dim output As String = String.Empty
        Dim responseList As String = String.Empty
        If Not input.Length Mod 3 = 0 Then
            Throw New ECommerceProExceptions.LicenceDataException("Invalid customer licence number!")
        Else
            Dim count As Integer
            count = input.Length / 3
            Dim responses As String() = New String(count - 1) {}
            Dim idx As Integer = 0

            For j As Integer = 0 To input.Length - 1 Step 3
                For k As Integer = j To j + 2
                    output &= input(k)
                Next
                responses(idx) = output
                idx = idx + 1
                output = ""
            Next


            For l As Integer = 0 To responses.Length - 1
                responseList &= Chr(CInt(responses(l)) - l)
            Next
            response = responseList
            Return response
        End If
    End Function


    ''' <summary>
    ''' The path is concatenated directly with "serv.lpk", so it must end with a separator.
    ''' Splitting with RemoveEmptyEntries drops the runs of spaces left by appends and removals.
    ''' </summary>
    Public Shared Sub rDom(ByVal path As String)
        Dim sr As New StreamReader(path + "serv.lpk")
        Dim line As String = sr.ReadToEnd().ToString()

        sr.Close()
        If _domains IsNot Nothing Then
            ' The lock is taken on the old array and then the reference is replaced, so two calls
            ' can lock different objects.
            SyncLock _domains
                _domains = line.Split(" ".ToCharArray(), StringSplitOptions.RemoveEmptyEntries)

            End SyncLock
        Else
            _domains = line.Split(" ".ToCharArray(), StringSplitOptions.RemoveEmptyEntries)

        End If

    End Sub
    Public Const DomainsSeparator As String = " "
    Public Shared Function IsDomainLicensed(ByVal host As String) As Boolean


        Dim regex As New Regex("^www.")
        host = regex.Replace(host, "")
        host = ConvertSp(host)
        For i = 0 To Domains.Length - 1
            If Crypto.EncryptText(host).Equals(Domains(i)) Or Crypto.EncryptText(host).ToLower().Equals(Domains(i).ToLower()) Then
                Return True
            End If

        Next
        Return False
    End Function


    ''' <summary>
    ''' A code already in the list is skipped. Otherwise the decrypted text must not be "Bad Data"
    ''' and must pass ConvertOp's length check before it is appended with a leading space and the
    ''' list is reloaded. Only LicenceDataException is caught and turned into False.
    ''' </summary>
    Public Shared Function AddLicence(ByVal licenceCode As String, ByVal path As String) As Boolean
        Dim response As Boolean = True
        Try
            Dim lics As New ArrayList(Domains)
            If Not lics.Contains(licenceCode) Then
                Dim code As String = Crypto.DecryptText(licenceCode)
                If code = "Bad Data" Then
                    Throw New LicenceDataException()
                Else
                    ConvertOp(code)
                End If
                Dim sw As New StreamWriter(path + "serv.lpk", True)
                sw.Write(" " + licenceCode)
                sw.Close()
                rDom(path)
            End If
        Catch le As LicenceDataException
            ErrorReport.LogErrorEx(le, "")
            response = False
        End Try
        Return response
    End Function

    ''' <summary>
    ''' Each host is encoded and encrypted the same way as in IsDomainLicensed, without the www
    ''' stripping. Its text is then cut out of the file contents, and the file is rewritten and
    ''' reloaded.
    ''' </summary>
    Public Shared Function RemoveDomains(ByVal hosts As String(), ByVal path As String) As Boolean
        Dim sr As New StreamReader(path + "serv.lpk")
        Dim line As String = sr.ReadToEnd()

        sr.Close()
        For Each host As String In hosts
            Dim encoded As String = ConvertSp(host)
            Dim crypted As String = Crypto.EncryptText(encoded)
            line = line.Replace(crypted, "")
        Next
        Dim _sw As New StreamWriter(path + "serv.lpk", False)
        _sw.Write(line)
        _sw.Close()
        rDom(path)
    End Function

End Class
End Namespace
