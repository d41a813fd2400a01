Imports System.Security
Imports System.Xml
Imports CyviTra
Imports System.Security.Cryptography
Imports System.Web

''' <summary>
''' Class that enunciates a list of User Roles (an ArrayList of UserRoleObjects in properly)
''' For purposes of writing to XML, etc...
''' </summary>
''' 
<Serializable()>
Public Class DranoZos
  Inherits System.Collections.CollectionBase

  Public Enum RemoveTypes
    User = 0
    Role = 1
  End Enum

  ''' <summary>
  ''' Default Constructor
  ''' </summary>
  ''' 
  Sub New()

    MyBase.New()

  End Sub

  ''' <summary>
  ''' Append user role to structure
  ''' </summary>
  ''' 
  Public Overloads Function Add(ByVal Value As DranoZo) As Boolean

    Dim bSuccess As Boolean

    bSuccess = False

    ' only want distinct names in the list
    If Not IsUserInRole(Value.Username, Value.Rolename, Value.AppDomainName) Then
      InnerList.Add(Value)
      bSuccess = True
    End If

    Return bSuccess

  End Function


  ''' <summary>
  ''' Function, same as above Add(Value As DranoZo) but using parms
  ''' </summary>
  ''' 
  Public Overloads Function Add(ByVal Username As String, ByVal Rolename As String, ByVal sAppDomain As String) As Boolean

    Dim role As New DranoZo
    Dim bSuccess As Boolean

    role.Username = Username
    role.Rolename = Rolename
    role.AppDomainName = sAppDomain

    ' Like Add(DranoZo), a link that already exists leaves this False, so this overload returns
    ' True only when the link is added, and False for duplicates or when the list add throws.
    bSuccess = False
    If Not IsUserInRole(Username, Rolename, sAppDomain) Then
      Try
        InnerList.Add(role)
        bSuccess = True
      Catch
        bSuccess = False
      End Try
    End If

    Return bSuccess

  End Function


  ''' <summary>
  ''' Count of items
  ''' </summary>
  ''' 
  Public Function StructureItemCount() As Integer

    StructureItemCount = InnerList.Count

  End Function


  ''' <summary>
  ''' Reference an item via its index
  ''' </summary>
  ''' 
  Public Function Item(ByVal Index As Integer) As DranoZo

    Item = CType(InnerList(Index), DranoZo)

  End Function


  ''' <summary>
  ''' Get specific role from a specified user
  ''' </summary>
  ''' 
  Public Function Item(ByVal Username As String) As DranoZo

    Dim iX As Integer
    Dim roleItem As DranoZo

    '  get to the desired index 
    iX = -1
    For Each roleItem In InnerList
      ' No Exit For, so when a user holds several roles the last matching entry wins; Nothing is
      ' returned when none match.
      If roleItem.Username.ToUpper = Username.ToUpper Then
        iX = InnerList.IndexOf(roleItem)
      End If
    Next

    '  was the date found?
    If iX = -1 Then
      roleItem = Nothing
    Else
      '  reference the queried item
      roleItem = CType(InnerList(iX), DranoZo)
    End If

    Return roleItem

  End Function


  ''' <summary>
  ''' Get a list of User Roles ( DranoZo objects )
  ''' </summary>
  ''' 
  Public Function GetRoles(ByVal Username As String) As ArrayList

    Dim rArray As New ArrayList
    Dim rolex As DranoZo

    ' Matches the user in every application, and returns DranoZo objects rather than role names.
    For Each rolex In InnerList
      If rolex.Username.ToUpper = Username.ToUpper Then
        rArray.Add(rolex)
      End If
    Next

    Return rArray

  End Function


  ''' <summary>
  ''' Get a list of Usernames
  ''' </summary>
  ''' 
  Public Function GetUsers(ByVal Rolename As String, ByVal sAppDomain As String) As ArrayList

    Dim rArray As New ArrayList
    Dim rolex As DranoZo

    For Each rolex In InnerList
      If rolex.Rolename.ToUpper = Rolename.ToUpper And rolex.AppDomainName.ToUpper = sAppDomain.ToUpper Then
        ' Returns usernames as strings, which IsUserInRole relies on when it calls ToUpper on each
        ' item.
        rArray.Add(rolex.Username)
      End If
    Next

    Return rArray

  End Function


  ''' <summary>
  ''' Returns true if user is in specified role
  ''' </summary>
  ''' 
  Public Function IsUserInRole(ByVal Username As String, ByVal Rolename As String, ByVal sAppDomain As String) As Boolean

    Dim rArray As New ArrayList
    Dim iX As Integer
    Dim iFound As Integer

    iFound = -1
    rArray = GetUsers(Rolename, sAppDomain)
    For iX = 0 To rArray.Count - 1
      ' Items come back as Object, so ToUpper here is a late-bound call on the string from
      ' GetUsers.
      If rArray(iX).ToUpper = Username.ToUpper Then
        iFound = iX
      End If
    Next

    If iFound >= 0 Then
      IsUserInRole = True
    Else
      IsUserInRole = False
    End If

  End Function


  ''' <summary>
  ''' Get the index of the object 
  ''' </summary> 
  ''' <param name="UserRoleObj"></param>
  ''' 
  Public Function IndexOf(ByVal UserRoleObj As DranoZo) As Integer

    IndexOf = InnerList.IndexOf(UserRoleObj)

  End Function

  ''' <summary>
  ''' Reference an item via its specific object
  ''' </summary>
  ''' 
  Public Function Item(ByVal UserRoleObj As DranoZo) As DranoZo

    Dim iIndex As Integer

    iIndex = InnerList.IndexOf(UserRoleObj)
    ' If the object is not in the list, IndexOf gives -1 and this indexer throws.
    Return CType(InnerList(iIndex), DranoZo)

  End Function


  ''' <summary>
  ''' Remove an object from the structure
  ''' </summary>
  ''' <param name="UserRoleObj"></param>
  ''' 
  Public Sub Remove(ByVal UserRoleObj As DranoZo)

    InnerList.Remove(UserRoleObj)

  End Sub


  ''' <summary>
  ''' Remove a user from a role ( no longer in that role )
  ''' </summary>
  ''' 
  Public Function RemoveUserFromRole(ByVal User As String, ByVal Role As String, ByVal sAppDomain As String) As Boolean

    Dim iX As Integer
    Dim bDeleted As Boolean
    Dim Username, Rolename, AppDomain As String
    Dim item As DranoZo

    iX = -1
    For Each item In InnerList
      Username = item.Username
      Rolename = item.Rolename
      AppDomain = item.AppDomainName
      ' Add keeps links distinct, so one match is expected; if several exist, only the last one
      ' found is removed.
      If User.ToUpper = Username.ToUpper And Role.ToUpper = Rolename.ToUpper And sAppDomain.ToUpper = AppDomain.ToUpper Then
        iX = InnerList.IndexOf(item)
      End If
    Next

    If iX > -1 Then
      InnerList.RemoveAt(iX)
      bDeleted = True
    Else
      bDeleted = False
    End If

    Return bDeleted

  End Function


  ''' <summary>
  ''' Remove all traces of a user from the list.
  ''' </summary>
  ''' 
  Public Function RemoveAllTracesOfUser(ByVal sUser As String) As Boolean

    Dim bSuccess As Boolean
    Dim remx As ArrayList

    Const cThisProcedure As String = "DranoZos.RemoveAllTracesOfUser"

    bSuccess = True

    Try
      remx = New ArrayList()
      Dim iX As Integer = -1
      Dim bDeleted As Boolean = False

      Dim item As DranoZo
      ' Matches are gathered first and removed in a second loop, because removing from InnerList
      ' while For Each walks it makes the enumerator throw.
      For Each item In InnerList
        ' Removes the user from every application. A Nothing name in the list or argument throws,
        ' which is caught and turns into False.
        If item.Username.ToUpper = sUser.ToUpper Then
          remx.Add(item)
        End If
      Next

      If remx.Count > 0 Then
        For Each item In remx
          InnerList.Remove(item)
        Next item
      End If

    Catch ex As Exception
      bSuccess = False
    Finally
      remx = Nothing
    End Try

    Return bSuccess

  End Function


  ''' <summary>
  ''' Remove all traces of a specific application from the list.
  ''' </summary>
  ''' 
  Public Function RemoveAllTracesOfAppDomain(ByVal sAppDomain As String) As Boolean

    Dim bSuccess As Boolean
    Dim remx As ArrayList

    Const cThisProcedure As String = "DranoZos.RemoveAllTracesOfAppDomain"

    bSuccess = True

    Try
      remx = New ArrayList()
      Dim iX As Integer = -1
      Dim bDeleted As Boolean = False

      Dim item As DranoZo
      For Each item In InnerList
        If item.AppDomainName.ToUpper = sAppDomain.ToUpper Then
          remx.Add(item)
        End If
      Next

      If remx.Count > 0 Then
        For Each item In remx
          InnerList.Remove(item)
        Next item
      End If

    Catch ex As Exception
      bSuccess = False
    Finally
      remx = Nothing
    End Try

    Return bSuccess

  End Function


  ''' <summary>
  ''' Remove all traces of a role from the list.
  ''' </summary>
  ''' 
  Public Function RemoveAllTracesOfRole(ByVal Rolename As String, ByVal sAppDomain As String) As Boolean

    Dim bSuccess As Boolean
    Dim remx As ArrayList

    Const cThisProcedure As String = "DranoZos.RemoveAllTracesOfRole"

    bSuccess = True

    Try
      remx = New ArrayList()
      Dim iX As Integer = -1
      Dim bDeleted As Boolean = False

      Dim item As DranoZo
      For Each item In InnerList
        If item.Rolename.ToUpper = Rolename.ToUpper And item.AppDomainName.ToUpper = sAppDomain.ToUpper Then
          remx.Add(item)
        End If
      Next

      If remx.Count > 0 Then
        For Each item In remx
          InnerList.Remove(item)
        Next item
      End If

    Catch ex As Exception
      bSuccess = False
    Finally
      remx = Nothing
    End Try

    Return bSuccess

  End Function


  ''' <summary>
  ''' Remove an object from the structure
  ''' </summary>
  ''' <param name="Index"></param>
  ''' 
  Public Sub Remove(ByVal Index As Integer)

    Dim remx As DranoZo = CType(InnerList(Index), DranoZo)
    If Not (remx Is Nothing) Then
      ' Remove by object drops the first equal entry, which is the one at Index unless the same
      ' object also sits earlier. An Index out of range throws on the line above.
      InnerList.Remove(remx)
    End If

  End Sub

End Class
