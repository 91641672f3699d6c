' Decides whether a trial period is still running by comparing a date taken from web server
' response headers with a build date plus 30 days. IsTrialValid first requires one of three hosts
' to answer a ping. It then reduces both dates to whole days through ParseDate before comparing
' them. Any failure along the way, including having no network, ends in False.
Option Compare Text

Imports System.Globalization

Namespace TrialCheck
Module ExpiryChecker
    Private Function ParseDate(something As String) As DateTime
        Dim strDate = DateTime.ParseExact(something, "yyyyMMdd", CultureInfo.CurrentCulture)
        Return strDate
    End Function

    Private Function IsNetworkAvailable() As Boolean

        Dim addressList As String() = {"google.com", "yahoo.com", "baidu.com"}
        Dim pingable As Boolean = False

        Try
            For Each address As String In addressList
                ' Stops at the first host that answers within 1500 ms. An exception from any ping
                ' ends the loop and reports False.
                If My.Computer.Network.Ping(address, 1500) Then
                    Return True
                End If
            Next
            Return pingable

        Catch
            Return pingable
        End Try
    End Function

    Private Function GetInternetDate() As String
        Dim strDate As String

        ' Local time is the fallback result when no server supplies a Date header or a request
        ' throws.
        strDate = Now.ToString()
        Dim myWebRequest As System.Net.WebRequest = Nothing
        Dim myWebResponse As System.Net.WebResponse = Nothing
        Dim myWebHeaderCollection As System.Net.WebHeaderCollection = Nothing

        'These servers are queried in turn until one responds
        'with the header containing the date and time
        Dim servers() As String = New String() {"http://www.google.com",
                 "http://www.microsoft.com",
                 "http://www.amazon.com"}

        Try
            Dim I As Integer
            'Assign the current date from the first server that responds

            For I = 0 To servers.Length - 1
                myWebRequest = Net.WebRequest.Create(servers(I))
                myWebRequest.Timeout = 2000
                myWebRequest.Credentials = _
                  System.Net.CredentialCache.DefaultCredentials
                myWebResponse = myWebRequest.GetResponse()
                myWebHeaderCollection = myWebResponse.Headers
                For Each HeaderKey As String In myWebHeaderCollection.AllKeys
                    ' Under Option Compare Text this Like pattern is case-insensitive, so a header
                    ' named Date or date matches. Exit Try leaves both loops and goes straight to
                    ' Finally.
                    If HeaderKey Like "?ate" Then
                        strDate = myWebHeaderCollection(HeaderKey)
                        Exit Try
                    End If
                Next
            Next

        Catch ex As Exception
            Return strDate

        Finally
            'Make sure all resources are released
            If Not (myWebRequest Is Nothing) Then myWebRequest.Abort()
            If Not (myWebResponse Is Nothing) Then myWebResponse.Close()
            If Not (myWebHeaderCollection Is Nothing) Then myWebHeaderCollection.Clear()
        End Try
        Return strDate
    End Function

    Public Function IsTrialValid() As Boolean
        Try
            If IsNetworkAvailable() = False Then Return False
            ' Converting the date to yyyyMMdd and parsing it back drops the time of day, so only
            ' calendar days are compared.
            Dim strDateToday = ParseDate(Date.Parse(GetInternetDate()).ToString("yyyyMMdd"))
            Dim strDateComp = ParseDate(MacroPgLetter.AssocParams.BuildingDate).AddDays(30)
            ' Only a date strictly later than the build date plus 30 days fails, so day 30 itself
            ' still counts as valid.
            If (DateTime.Compare(strDateToday, strDateComp) > 0) Then
                Return False
            End If
            Return True
        Catch
            Return False
        End Try
    End Function
End Module
End Namespace
