' Builds and restyles the contact tree trBuddies on the main form from the role-filtered views of
' the form's BuddyProcessorObj. LoadDataToTree clears the tree and adds up to four headings in a
' fixed order (roles 2, 1, 4 and 5), each only when its view has rows; updateBuddyTree later
' restyles existing member nodes when a status changes. Headings carry negative string tags, while
' members carry their ClientId as tag and LoginId as text. Member styling is the same in both
' places: blue bold 11-pixel Arial when online, grey regular when offline.
Namespace Telrotix
    Public Class BuddyTreeManager
        ''' <summary>
        ''' The form that owns trBuddies and BuddyProcessorObj; every method here reaches both
        ''' through it.
        ''' </summary>
        Private MainFormObj As MainForm1
        Public Sub New(ByVal MainObj As MainForm1)
            MainFormObj = MainObj
        End Sub

        ''' <summary>
        ''' Matching is by node text, so loginname must be the LoginId shown on the node; a login
        ''' that appears under several headings is restyled under each one.
        ''' </summary>
        Public Sub updateBuddyTree(ByVal ClientStatus As Boolean, ByVal loginname As String)

            Dim rowNode As TreeNode

            ' Member nodes sit one level below the role headings. A member whose text equals
            ' loginname gets online styling (blue, bold) or offline styling (grey, regular).
            For Each headingNode As TreeNode In MainFormObj.trBuddies.Nodes
                For Each rowNode In headingNode.Nodes

                    If rowNode.Text = loginname Then

                        If ClientStatus Then

                            rowNode.ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
                            rowNode.NodeFont = New Font(MainFormObj.trBuddies.Font, FontStyle.Bold)
                            ' This assignment replaces the font set on the line before, so the
                            ' node ends up in 11-pixel Arial bold, like the nodes built by the Add
                            ' methods.
                            rowNode.NodeFont = New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.Pixel)
                        Else
                            rowNode.ForeColor = System.Drawing.Color.FromArgb(128, 128, 128)
                            rowNode.NodeFont = New Font(MainFormObj.trBuddies.Font, FontStyle.Regular)
                            ' As in the online branch, the final font is 11-pixel Arial, here
                            ' regular.
                            rowNode.NodeFont = New Font("Arial", 11, FontStyle.Regular, GraphicsUnit.Pixel)
                        End If

                    End If

                Next
            Next

        End Sub

        ''' <summary>
        ''' Headings appear in call order: Customers, Technical Support, Billing Support, Comercial
        ''' Support. SyncLock on the tree control stops two callers that lock the same control from
        ''' rebuilding it at the same time.
        ''' </summary>
        Public Sub LoadDataToTree(ByVal selectedCompany As String)
            SyncLock MainFormObj.trBuddies
                ' BeginUpdate holds off repainting while nodes are cleared and added; EndUpdate
                ' has to follow, and ExpandAll then opens every heading so its members are
                ' visible.
                MainFormObj.trBuddies.BeginUpdate()
                MainFormObj.trBuddies.Nodes.Clear()
                AddCusomerNodeToTree(selectedCompany)
                AddTechSupportsToTree(selectedCompany)
                AddBillingSupportsToTree(selectedCompany)
                AddAdminSupportsToTree(selectedCompany)
                MainFormObj.trBuddies.EndUpdate()
                MainFormObj.trBuddies.ExpandAll()
            End SyncLock
        End Sub

        ''' <summary>
        ''' Role 2 view placed under a plain Customers heading tagged "-100", with member nodes left
        ''' in the default style.
        ''' </summary>
        Private Sub AddCompanyNodesToTree(ByVal selectedCompany As String)

            ' The Integer role is converted to the String parameter, so the filter compares RoleId
            ' with '2'.
            Dim companyBuddies As System.Data.DataView = MainFormObj.BuddyProcessorObj.getBuddiesDataViewWithRespectToRole(selectedCompany, 2)

            If companyBuddies Is Nothing Then Exit Sub

            Dim customersNode As TreeNode = MainFormObj.trBuddies.Nodes.Add("Customers")
            customersNode.Tag = "-100"

            Dim treeNodeObj As TreeNode
            For Each rowView As DataRowView In companyBuddies

                Dim loginId = rowView("LoginId")
                Dim clientId = rowView("ClientId")
                treeNodeObj = customersNode.Nodes.Add(loginId)
                treeNodeObj.Tag = clientId
                treeNodeObj.Text = loginId
            Next
        End Sub

        ''' <summary>
        ''' Customers heading for role 2, tagged "-200" and styled as a bold 12-pixel dark blue
        ''' heading.
        ''' </summary>
        Private Sub AddCusomerNodeToTree(ByVal selectedCompany As String)

            Dim companyBuddies As System.Data.DataView = MainFormObj.BuddyProcessorObj.getBuddiesDataViewWithRespectToRole(selectedCompany, 2)

            ' No customers means no heading at all, so the tree can start with a support heading.
            If companyBuddies Is Nothing Then Exit Sub

            Dim customersNode As TreeNode = MainFormObj.trBuddies.Nodes.Add("Customers")
            customersNode.Tag = "-200"
            customersNode.NodeFont = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Pixel)
            customersNode.ForeColor = System.Drawing.Color.FromArgb(4, 4, 144)

            Dim treeNodeObj As TreeNode
            For Each rowView As DataRowView In companyBuddies

                Dim loginId = rowView("LoginId")
                Dim clientId = rowView("ClientId")
                treeNodeObj = customersNode.Nodes.Add(loginId)
                ' An Estado of 1 marks an online member; any other value gets the offline style,
                ' matching the two cases in updateBuddyTree.
                If rowView("Estado") = 1 Then

                    treeNodeObj.ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    treeNodeObj.NodeFont = New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.Pixel)
                Else
                    treeNodeObj.ForeColor = System.Drawing.Color.FromArgb(128, 128, 128)
                    treeNodeObj.NodeFont = New Font("Arial", 11, FontStyle.Regular, GraphicsUnit.Pixel)
                End If
                ' The tag carries the ClientId, which BuddyListProcessor.isValidMemberNode checks
                ' for a positive number.
                treeNodeObj.Tag = clientId
                treeNodeObj.Text = loginId
            Next
        End Sub

        ''' <summary>
        ''' Technical Support heading for role 1, tagged "-300", built the same way as the customers
        ''' heading.
        ''' </summary>
        Private Sub AddTechSupportsToTree(ByVal selectedCompany As String)
            Dim companyBuddies As System.Data.DataView = MainFormObj.BuddyProcessorObj.getBuddiesDataViewWithRespectToRole(selectedCompany, 1)

            If companyBuddies Is Nothing Then Exit Sub

            Dim headingNode As TreeNode = MainFormObj.trBuddies.Nodes.Add("Technical Support")
            headingNode.Tag = "-300"
            headingNode.NodeFont = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Pixel)
            headingNode.ForeColor = System.Drawing.Color.FromArgb(4, 4, 144)
            Dim treeNodeObj As TreeNode
            For Each rowView As DataRowView In companyBuddies

                Dim loginId = rowView("LoginId")
                Dim clientId = rowView("ClientId")
                treeNodeObj = headingNode.Nodes.Add(loginId)
                If rowView("Estado") = 1 Then

                    treeNodeObj.ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    treeNodeObj.NodeFont = New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.Pixel)
                Else
                    treeNodeObj.ForeColor = System.Drawing.Color.FromArgb(128, 128, 128)
                    treeNodeObj.NodeFont = New Font("Arial", 11, FontStyle.Regular, GraphicsUnit.Pixel)
                End If
                treeNodeObj.Tag = clientId
                treeNodeObj.Text = loginId
            Next

        End Sub

        ''' <summary>
        ''' Billing Support heading for role 4, tagged "-400", with the same member styling.
        ''' </summary>
        Private Sub AddBillingSupportsToTree(ByVal selectedCompany As String)
            Dim companyBuddies As System.Data.DataView = MainFormObj.BuddyProcessorObj.getBuddiesDataViewWithRespectToRole(selectedCompany, 4)

            If companyBuddies Is Nothing Then Exit Sub

            Dim headingNode As TreeNode = MainFormObj.trBuddies.Nodes.Add("Billing Support")
            headingNode.Tag = "-400"
            headingNode.NodeFont = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Pixel)
            headingNode.ForeColor = System.Drawing.Color.FromArgb(4, 4, 144)

            Dim treeNodeObj As TreeNode
            For Each rowView As DataRowView In companyBuddies

                Dim loginId = rowView("LoginId")
                Dim clientId = rowView("ClientId")
                treeNodeObj = headingNode.Nodes.Add(loginId)
                If rowView("Estado") = 1 Then

                    treeNodeObj.ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    treeNodeObj.NodeFont = New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.Pixel)
                Else
                    treeNodeObj.ForeColor = System.Drawing.Color.FromArgb(128, 128, 128)
                    treeNodeObj.NodeFont = New Font("Arial", 11, FontStyle.Regular, GraphicsUnit.Pixel)
                End If
                treeNodeObj.Tag = clientId
                treeNodeObj.Text = loginId
            Next

        End Sub

        ''' <summary>
        ''' Role 5 heading, tagged "-500", built like the other support headings.
        ''' </summary>
        Private Sub AddAdminSupportsToTree(ByVal selectedCompany As String)

            Dim companyBuddies As System.Data.DataView = MainFormObj.BuddyProcessorObj.getBuddiesDataViewWithRespectToRole(selectedCompany, 5)

            If companyBuddies Is Nothing Then Exit Sub

            Dim headingNode As TreeNode = MainFormObj.trBuddies.Nodes.Add("Comercial Support")
            headingNode.Tag = "-500"
            headingNode.NodeFont = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Pixel)
            headingNode.ForeColor = System.Drawing.Color.FromArgb(4, 4, 144)

            Dim treeNodeObj As TreeNode
            For Each rowView As DataRowView In companyBuddies

                Dim loginId = rowView("LoginId")
                Dim clientId = rowView("ClientId")
                treeNodeObj = headingNode.Nodes.Add(loginId)
                If rowView("Estado") = 1 Then

                    treeNodeObj.ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    treeNodeObj.NodeFont = New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.Pixel)
                Else
                    treeNodeObj.ForeColor = System.Drawing.Color.FromArgb(128, 128, 128)
                    treeNodeObj.NodeFont = New Font("Arial", 11, FontStyle.Regular, GraphicsUnit.Pixel)
                End If
                treeNodeObj.Tag = clientId
                treeNodeObj.Text = loginId
            Next
        End Sub

    End Class
End Namespace
