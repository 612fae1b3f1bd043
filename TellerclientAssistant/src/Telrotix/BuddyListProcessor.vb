' Keeps the client's contact list and master details as DataSets parsed from XML text carried by
' server objects, and answers role, company and status questions against the first table of the
' contact list. updateBuddySet replaces the contact list and then rebuilds the sorted, distinct
' company list, so it has to run before any lookup; the lookups that index Tables(0) directly need
' that dataset to exist. Filters are built by string concatenation, with single quotes doubled in
' company and login values. BuddyTreeManager reads the role views here to fill its tree, and the
' ClientId tags on member nodes come back through isValidMemberNode and getBuddyTag.
Imports System.IO
Imports TellerChatLibrary.chatlibrary

Namespace Telrotix

    Public Class BuddyListProcessor
#Region "Class members"
        ''' <summary>
        ''' Latest contact list; updateBuddySet replaces it as a whole, and it is Nothing when the
        ''' XML produced no tables.
        ''' </summary>
        Private BuddyDataset As DataSet
        ''' <summary>
        ''' Latest master details, replaced by updatemasterSet and returned to its caller; no other
        ''' method here reads it.
        ''' </summary>
        Private MasterDataSet As DataSet
#End Region
        ''' <summary>
        ''' Distinct company names in ascending order, rebuilt from BuddyDataset on every
        ''' updateBuddySet and handed out as this same instance by getAllCompaniesCollection.
        ''' </summary>
        Private CompaniesArr As New ArrayList()

#Region "Methods"
        ''' <summary>
        ''' Parses the getlistaUsuarios XML text into a new DataSet; ReadXml infers the tables from
        ''' the elements, and input that yields no table gives Nothing instead of an empty set.
        ''' </summary>
        Private Function ConvertBuddysetToDataset(ByVal Buddyset As BuddySet) As DataSet
            Dim DatasetObj As DataSet = New DataSet()
            Dim sReader As New StringReader(Buddyset.getlistaUsuarios)
            DatasetObj.ReadXml(sReader)
            If DatasetObj.Tables.Count > 0 Then
                Return DatasetObj
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Same parsing as the contact list, applied to the getMasterDetails text.
        ''' </summary>
        Private Function ConvertmasterToDataset(ByVal masterset As MasterDetails) As DataSet
            Dim DatasetObj As DataSet = New DataSet()
            Dim sReader As New StringReader(masterset.getMasterDetails)
            DatasetObj.ReadXml(sReader)
            If DatasetObj.Tables.Count > 0 Then
                Return DatasetObj
            Else
                Return Nothing
            End If

        End Function
#End Region
#Region "Functions Called from MainForm"

        ' Call this function when buddy set arrives from server
        Public Function updateBuddySet(ByVal Buddyset As BuddySet) As System.Data.DataSet
            ' The company list is derived from the new contact list, so it is rebuilt right after
            ' the replacement; a Nothing result leaves the list empty.
            BuddyDataset = ConvertBuddysetToDataset(Buddyset)
            LoadAllCompaniesToCollection()
            Return BuddyDataset
        End Function
        Public Function updatemasterSet(ByVal masterset As MasterDetails) As System.Data.DataSet
            MasterDataSet = ConvertmasterToDataset(masterset)
            Return MasterDataSet
        End Function
        ''' <summary>
        ''' True only when the login is a RoleId 2 row of that company and no other RoleId 2 row in
        ''' the company has a different login. Example: company C1 with customers ann and bob gives
        ''' False for ann, because bob's row passes the filter; with ann alone the select is empty
        ''' and the result is True.
        ''' </summary>
        Public Function OnlyOneCustomer(ByVal ClientId As String, ByVal CompanyId As String) As Boolean
            If IsCustomerByClientIdCompanyId(ClientId, CompanyId) Then
                If Not BuddyDataset Is Nothing AndAlso BuddyDataset.Tables.Count > 0 Then
                    If BuddyDataset.Tables(0).Rows.Count > 0 Then
                        ' Doubling single quotes keeps a value valid inside the filter literal, so
                        ' O'Brien is written as 'O''Brien'.
                        Dim results_row As System.Data.DataRow() = BuddyDataset.Tables(0).Select("RoleId=2 AND CompanyName='" & CompanyId.Replace("'", "''") & "' AND LoginId<>'" & ClientId.Replace("'", "''") & "'")
                        If results_row.Length <= 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If

            End If
            Return False
        End Function


        ' Call this function if buddy status changed from server
        Public Function setStatusChangeInBuddyDataset(ByVal ClientStatus As ClientStatus) As String

            Dim results_row As System.Data.DataRow()   ' Get a DataRow
            Dim changed As Boolean = False
            ' Every row whose column 0 equals the client ID gets column 4 set from the incoming
            ' status: 1 online, 0 offline.
            For i As Integer = 0 To BuddyDataset.Tables(0).Rows.Count - 1
                If BuddyDataset.Tables(0).Rows(i).Item(0) = ClientStatus.getClientID Then
                    BuddyDataset.Tables(0).Rows(i).BeginEdit()
                    If Not ClientStatus.getStatus Then
                        BuddyDataset.Tables(0).Rows(i).Item(4) = 0
                    Else
                        BuddyDataset.Tables(0).Rows(i).Item(4) = 1
                    End If
                    BuddyDataset.Tables(0).Rows(i).EndEdit()
                    changed = True
                End If
            Next

            ' The result names the buddy whose status changed: column 1 of the first row whose
            ' ClientId matches, with "[Admin]" appended when column 3 is "Admin". Nothing comes
            ' back when no row matched, and also when the table has more than one row and the
            ' client ID is 0.
            If changed Then
                If BuddyDataset.Tables(0).Rows.Count > 1 Then
                    If ClientStatus.getClientID = 0 Then
                        Return Nothing
                    Else
                        results_row = BuddyDataset.Tables(0).Select("ClientId ='" & ClientStatus.getClientID & "'")
                        If results_row(0).Item(3) = "Admin" Then
                            Return results_row(0).Item(1) & "[Admin]"
                        Else
                            Return results_row(0).Item(1)
                        End If
                    End If
                Else
                    ' With a single row, the name is built the same way whichever value column 4
                    ' holds.
                    results_row = BuddyDataset.Tables(0).Select("ClientId ='" & ClientStatus.getClientID & "'")
                    If results_row(0).Item(0) = ClientStatus.getClientID Then
                        If results_row(0).Item(4) Then
                            ClientStatus = New ClientStatus(results_row(0).Item(0), True)
                            If results_row(0).Item(3) = "Admin" Then
                                Return results_row(0).Item(1) & "[Admin]"
                            Else
                                Return results_row(0).Item(1)
                            End If
                        Else
                            ClientStatus = New ClientStatus(results_row(0).Item(0), False)
                            If results_row(0).Item(3) = "Admin" Then
                                Return results_row(0).Item(1) & "[Admin]"
                            Else
                                Return results_row(0).Item(1)
                            End If
                        End If
                    End If
                End If
            Else
                Return Nothing
            End If
        End Function

        ' Call this function when a buddy joined in a company and we need to display in tree
        Public Function isBuddyInSelectedCompaniesTree(ByVal selectedCompanyName As String, ByVal ClientStatus As ClientStatus) As Boolean
            Dim results_row As System.Data.DataRow()
            ' True when any row has both the given company name and the status's client ID.
            results_row = BuddyDataset.Tables(0).Select("CompanyName = '" & selectedCompanyName.Replace("'", "''") & "' AND " & "ClientId = '" & ClientStatus.getClientID & "' ")
            If results_row.Length > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ' Call this function when yoyu need to get list of buddies in a tree node
        Public Function getBuddiesDataViewWithRespectToRole(ByVal selectedCompanyName As String, ByVal roleId As String) As System.Data.DataView

            ' The view filters Tables(0) in place: rows of the company with the given role, minus
            ' the user's own login from general.getSelfLoginID, sorted by LoginID. An empty view
            ' gives Nothing, which BuddyTreeManager uses to leave out that heading.
            Dim dv As New DataView
            dv.Table = BuddyDataset.Tables(0)
            dv.RowFilter = "CompanyName = '" & selectedCompanyName.Replace("'", "''") & "' AND" & " RoleId = '" & roleId & "' AND" & " LoginID <> '" & general.getSelfLoginID().Replace("'", "''") & "'"
            dv.Sort = "LoginID"
            If dv.Count > 0 Then
                Return dv
            Else
                Return Nothing
            End If
        End Function


        Private Sub LoadAllCompaniesToCollection()
            CompaniesArr.Clear()
            Dim rowLookup As DataRow
            Dim rows() As DataRow
            If BuddyDataset Is Nothing = False Then
                ' An empty filter with a CompanyName sort returns every row ordered by company,
                ' and Contains skips repeats, so rows for B, A, B yield the list A, B.
                rows = BuddyDataset.Tables(0).Select("", "CompanyName")
                For Each rowLookup In rows
                    If CompaniesArr.Contains(rowLookup("CompanyName")) = False Then
                        CompaniesArr.Add(rowLookup("CompanyName"))
                    End If
                Next
            End If
        End Sub


        ' Call this function when you need get All companies Arraylist
        Public Function getAllCompaniesCollection() As ArrayList
            Try
                ' An empty list gives Nothing rather than an empty ArrayList, so callers have to
                ' test for Nothing.
                If CompaniesArr.Count > 0 Then
                    Return CompaniesArr
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try

        End Function


        ' Call this function when you need to know buddy BuddyOnline or Not
        Public Function isBuddyOnline(ByVal clientId As String) As Boolean
            Dim results_row As System.Data.DataRow()
            ' Matches rows whose Username equals the argument and whose status column holds 1.
            results_row = BuddyDataset.Tables(0).Select("Username =  '" & clientId & "'  AND status =1")
            If results_row.Length > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ' Call this function when you need to know buddy is Node for member or Not
        Public Function isValidMemberNode(ByVal clientId As String)
            ' No return type is declared, so the Boolean comes back as Object. Tree headings carry
            ' negative tags such as "-200" and members carry their ClientId, so this tells members
            ' from headings; a non-numeric tag makes CInt throw.
            If CInt(clientId) > 0 Then
                Return True
            Else
                Return False
            End If

        End Function


        ''' <summary>
        ''' Returns the argument unchanged.
        ''' </summary>
        Public Function getBuddyTag(ByVal clientId As String) As String
            Return clientId
        End Function

#End Region

        ''' <summary>
        ''' A customer is a row with this login, a CompanyName equal to the CompanyId argument, and
        ''' RoleId 2. The result is False when there is no contact list, no tables or no rows.
        ''' </summary>
        Public Function IsCustomerByClientIdCompanyId(ByVal ClientId As String, ByVal CompanyId As String) As Boolean
            Dim results_row As System.Data.DataRow() = Nothing
            Dim isCustomer As Boolean
            If Not BuddyDataset Is Nothing AndAlso BuddyDataset.Tables.Count > 0 Then
                If BuddyDataset.Tables(0).Rows.Count > 0 Then
                    results_row = BuddyDataset.Tables(0).Select("LoginId='" & ClientId.Replace("'", "''") + "' AND CompanyName='" & CompanyId.Replace("'", "''") & "' AND RoleId=2")
                    If results_row.Length > 0 Then
                        isCustomer = True
                    Else
                        isCustomer = False
                    End If
                Else

                End If
            Else

            End If
            Return isCustomer
        End Function
        Public Function GetiscustomerByLoginId(ByVal LoginId As String) As String
            Dim returnstr As Object = -1
            Dim results_row As System.Data.DataRow() = Nothing
            If Not BuddyDataset Is Nothing AndAlso BuddyDataset.Tables.Count > 0 Then
                If BuddyDataset.Tables(0).Rows.Count > 0 Then
                    ' The function is declared As String, so the result arrives as "True" when a
                    ' row for the login has PrimaryCompany above 0 and as "-1" otherwise,
                    ' including when there is no contact list or it has no rows.
                    results_row = BuddyDataset.Tables(0).Select("LoginId='" + LoginId.Replace("'", "''") + "' AND PrimaryCompany > 0")
                    If results_row.Length > 0 Then
                        Return True
                    Else
                        Return -1
                    End If
                Else

                End If
            Else

            End If

            Return returnstr
        End Function

        Public Function getLoginByID(ByVal clientId As Integer) As String

            Dim results_row As System.Data.DataRow() = Nothing
            Try
                ' Returns column 1, the login, of the first match. Returns "" when nothing matches or when the
                ' select throws.
                results_row = BuddyDataset.Tables(0).Select("Clientid = " & clientId.ToString)
                If results_row.Length > 0 Then
                    Return results_row(0).Item(1).ToString
                Else
                    Return ""
                End If
            Catch
                Return ""
            Finally
                results_row = Nothing
            End Try

        End Function

    End Class

End Namespace
