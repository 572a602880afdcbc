Imports System.Net.Mail

''' <summary>
''' Counts participants and local network use, and passes on the user names from each list it gets.
''' </summary>
Public Class Tracker
    Dim countDepo As Int32 = 0
    Dim countLocal As Int32 = 0
    Dim maxDepo As Int32 = 0
    Dim maxLocal As Int32 = 0
    Structure UserListItem
        Dim label As String
        Dim data As String
        Dim host As Boolean
    End Structure

    Public Event addedUsers(ByVal usernames As String())

    ''' <summary>
    ''' The event fires even for an empty list, with an empty array. Names keep list order; data and
    ''' host are not passed on.
    ''' </summary>
    Public Sub addUserList(userList As List(Of UserListItem))
        Dim i = 0
        Dim namesList As New List(Of String)
        While i < userList.Count
            namesList.Add(userList.Item(i).label)
            i += 1
        End While
        RaiseEvent addedUsers(namesList.ToArray())
    End Sub

    ''' <summary>
    ''' Any value above zero adds one use; zero or below takes one away.
    ''' </summary>
    Public Sub localNetUsage(ByVal useit As Int32)
        If useit > 0 Then
            countLocal += 1
        Else
            countLocal -= 1
        End If
    End Sub

End Class
