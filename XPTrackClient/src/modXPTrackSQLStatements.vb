''' <summary>
''' Builds SQL Server query text for issued items, items, users and zones by filling String.Format
''' placeholders with caller values, and joins search words into LIKE conditions through
''' CreateSqlWhereLike, which SQL_FIND_ITEMS uses for its text filter. Each function returns a
''' string and runs nothing itself. Single quotes are doubled in the entity type and the typed
''' filters, while the sAdditionalWhere and sWhere fragments are inserted exactly as given. Every
''' template goes through String.Format, so any literal brace added to one must be written doubled.
''' </summary>
Module modXPTrackSQLStatements
#Region "Issued Items"
    ''' <summary>
    ''' Lists up to 1000 items held by one entity in a positive quantity, optionally narrowed to one
    ''' item; sAdditionalWhere goes in as {2} unchanged, so it must start with its own AND.
    ''' </summary>
    Public Function SQL_ISSUED_ITEMS(ByVal iEntityID As Integer, ByVal sEntityType As String, Optional iItemId As Integer = -1, Optional ByVal sAdditionalWhere As String = "") As String
        Dim sSQL As String = "SELECT TOP 1000 i.description as item_description, ci.description as catalog_description, "
        sSQL += vbCrLf & "            ci.id as catalog_item_id, i.stock_no, i.serial_number, i.id as item_id, "
        sSQL += vbCrLf & "            i.status, i.item_type, ii.quantity"
        sSQL += vbCrLf & "            FROM issued_items ii"
        sSQL += vbCrLf & "            INNER JOIN items i ON ii.item_id = i.id "
        sSQL += vbCrLf & "            LEFT JOIN users u ON ii.entity_id = u.id AND ii.entity_type = 'user'"
        sSQL += vbCrLf & "            LEFT JOIN catalog_items ci ON ci.id = i.catalog_item_id"
        sSQL += vbCrLf & "            LEFT JOIN categories c ON c.id = ci.category_id"
        sSQL += vbCrLf & "            WHERE ii.entity_type='{0}' AND ii.entity_id={1}"
        sSQL += vbCrLf & "            AND ii.quantity > 0 {2} "

        ' The {3} placeholder only exists when an item id is given; otherwise String.Format
        ' ignores the extra iItemId argument.
        If iItemId > -1 Then sSQL += " AND item_id = {3}"

        If sEntityType IsNot Nothing Then sEntityType = sEntityType.Replace("'", "''")

        sSQL = String.Format(sSQL, sEntityType, iEntityID, sAdditionalWhere, iItemId)
        Return sSQL
    End Function
#End Region

#Region "Items"
    Public Function SQL_FIND_ITEMS(Optional ByVal sFilter As String = "", Optional ByVal iID As Integer = -1, Optional ByVal iLimit As Integer = -1, Optional bIncludePicture As Boolean = True, Optional sAdditionalWhere As String = "", Optional bIncludeIssuedItems As Boolean = False) As String
        Dim sSQL As String
        Dim sWhere As String = ""

        ' An id takes priority over the text filter, and a filter of only spaces adds no condition
        ' at all.
        If iID <> -1 Then
            sWhere = " AND (i.id=" & iID & ")"
        ElseIf Not String.IsNullOrEmpty(sFilter) Then
            Dim lstColumns As New List(Of String)
            If Not sFilter.Trim = "" Then

                lstColumns.Add("stock_no")
                lstColumns.Add("i.description")
                lstColumns.Add("ci.description")
                lstColumns.Add("mfg.name")
                lstColumns.Add("serial_number")

                ' bIncludeWHERE is False, so the search comes back as " (...)" and is joined to
                ' the outer WHERE with AND.
                sWhere = " AND " & CreateSqlWhereLike(lstColumns, sFilter, False)
            End If
        End If
        ' The extra condition is appended after the id or search clause, so it must carry its own
        ' leading AND.
        If Not String.IsNullOrEmpty(sAdditionalWhere) Then sWhere = sWhere & sAdditionalWhere

        Dim sLimit As String = ""
        If iLimit > 0 Then
            sLimit = " TOP " & iLimit
        End If

        ' Inner query: {0} is the TOP clause and {1} the conditions after the deleted_at test. The
        ' issued-to columns and the picture subqueries are added in the inner query only under the
        ' same flags that add the outer CASE expressions reading them. display_name for catalog
        ' "Cordless Drill", item "Drill" and stock "D-100" comes out as "Cordless Drill,
        ' Drill(D-100)". Item type 1 shows as Commodity, 2 as Consumable, and anything else as
        ' Unique.
        sSQL = "SELECT id as ItemID, serial_number as 'Serial #', stock_no as 'Stock #', 
		        item_type as ItemType, description as item_description,
		        CASE WHEN item_type=1 THEN 'Commodity'  WHEN item_type=2 THEN 'Consumable'  ELSE 'Unique' END  AS [Item Type],  " & IIf(bIncludeIssuedItems, "CASE WHEN issued_type = 'user' THEN (SELECT TOP 1 CONCAT(first_name, ' ', last_name) FROM users WHERE id = items.issued_to_id)
                 WHEN issued_type = 'job' THEN (SELECT TOP 1 name FROM jobs WHERE id = items.issued_to_id) 
                 WHEN issued_type = 'company' THEN (SELECT TOP 1 name FROM companies WHERE id = items.issued_to_id) 
                 ELSE '' END as issued_to_name, ", "") &
            IIf(bIncludePicture, " Case WHEN item_picture Is NULL THEN CASE WHEN catalog_picture Is NULL THEN NULL ELSE catalog_picture END ELSE item_picture END AS picture, ", "") & "*
            FROM(
            SELECT " & "{0} " &
                        IIf(bIncludeIssuedItems, "(SELECT COUNT(id) FROM issued_items WHERE item_id = i.id AND deleted_at IS NULL AND quantity > 0) as total_issued,
                  (SELECT TOP 1 entity_id FROM issued_items WHERE item_id = i.id AND deleted_at IS NULL AND quantity > 0) as issued_to_id,
                  (SELECT TOP 1 entity_type FROM issued_items WHERE item_id = i.id AND deleted_at IS NULL AND quantity > 0) as issued_type, ", "") &
                        "Case WHEN (mfg.name Is Null) THEN ci.description ELSE mfg.name + ' ' + ci.description END AS 'catalog_description',            
            ci.id as CatalogItemID, its.id As StatusID, i.id As item_id, its.name As status_name , i.*,
            i.description As search_string, " & IIf(bIncludePicture, " (SELECT TOP 1 picture FROM catalog_items_pictures cp WHERE cp.catalog_item_id = ci.id) as catalog_picture, 
            (SELECT TOP 1 picture FROM items_pictures ip WHERE ip.item_id = i.id) as item_picture, ", "") & "mfg.name AS mfg_name, 
            CASE WHEN ci.description IS NOT NULL THEN 
              CASE WHEN i.description IS NOT NULL THEN 
                CONCAT(ci.description, ', ', i.description, '(', stock_no, ')') 
              ELSE 
                CONCAT(ci.description, '(', stock_no, ')')
              END
            WHEN i.description IS NOT NULL THEN
              CONCAT(i.description, '(', stock_no, ')')  
            ELSE
              CONCAT('(', stock_no, ')')
            END as display_name,              
            its.name as item_status_name
            From items i   
            Left Join catalog_items ci on i.catalog_item_id=ci.id   
            Left Join item_statuses its on its.id = i.status  
            Left Join companies mfg ON mfg.id = ci.manufacturer_id  
            WHERE(i.deleted_at Is NULL) {1}) As items "

        sSQL = String.Format(sSQL, sLimit, sWhere)

        Return sSQL

    End Function
#End Region

#Region "Users"

    ''' <summary>
    ''' When an id is given it replaces any sWhere the caller passed, rather than adding to it.
    ''' </summary>
    Public Function SQL_FIND_USERS(Optional ByVal sFilter As String = "", Optional ByVal iID As Integer = -1, Optional ByVal iLimit As Integer = -1, Optional ByVal sWhere As String = "") As String
        Dim sSQL As String

        Dim sLimit As String = ""
        If iID <> -1 Then
            sWhere = " And (users.id=" & iID & ") "
        End If

        If iLimit > 0 Then
            sLimit = " TOP " & iLimit
        End If

        ' The filter fills {2} twice: once to prefer a badge containing the text, and once to
        ' match the whole display name.
        If sFilter IsNot Nothing Then sFilter = sFilter.Replace("'", "''")

        ' The display name is first name, last name and a badge: the badge matching the filter if
        ' one exists, else any undeleted badge, else ''. For example, filter "1001" yields "John
        ' Smith 1001". An empty filter becomes LIKE '%%', and the TOP limit applies to the outer,
        ' sorted result.
        sSQL = String.Format("Select {0} *, display_name as search_string FROM(
	        SELECT *, (first_name + ' ' + last_name + ' ' + 
          (CASE WHEN badge_no_filtered IS NOT NULL THEN badge_no_filtered ELSE 
          (CASE WHEN badge_no_top IS NULL THEN '' ELSE badge_no_top END) END)) as display_name 
          FROM(
      		SELECT first_name, users.last_name, companies.name As company_name, 
           users.id As ID, users.id As user_id, companies.id As company_id, 
           (SELECT TOP 1 badge_no FROM badges b WHERE b.user_id = users.id And b.deleted_at Is NULL) as badge_no_top,
           (SELECT TOP 1 badge_no FROM badges b WHERE b.user_id = users.id And b.deleted_at Is NULL AND b.badge_no LIKE '%{2}%') as badge_no_filtered,
           p.picture
			    From users 
           Left OUTER JOIN companies on users.company_id = companies.id 
           Left OUTER JOIN users_pictures p on p.user_id = users.id 		
           WHERE users.deleted_at Is NULL {1}) as search_string
        	) as outer_search
	      WHERE display_name LIKE '%{2}%'
	      ORDER BY first_name ASC", sLimit, sWhere, sFilter)
        Return sSQL

    End Function

#End Region

#Region "Zones"
    ''' <summary>
    ''' Looks up a zone by id, or by any name containing the filter; a Nothing filter is formatted
    ''' as empty text, so every named zone matches.
    ''' </summary>
    Public Function SQL_FIND_ZONES(Optional ByVal sFilter As String = "", Optional ByVal iID As Integer = -1) As String
        Dim sWhere As String = ""
        If iID <> -1 Then
            sWhere = " (id=" & iID & ") "
        Else
            sWhere = " name Like '%{0}%' "
            If sFilter IsNot Nothing Then sFilter = sFilter.Replace("'", "''")
            sWhere = String.Format(sWhere, sFilter)
        End If
        Return String.Format("SELECT id, name FROM zones WHERE {0} ", sWhere)
    End Function
#End Region

#Region "Utility Functions"
    ''' <summary>
    ''' Each space-separated term must match at least one field, and the field conditions for a term
    ''' are ORed. For example, fields stock_no and i.description with "dr 10" give " WHERE
    ''' (([stock_no] LIKE '%dr%' OR i.description LIKE '%dr%') AND ([stock_no] LIKE '%10%' OR
    ''' i.description LIKE '%10%'))". An empty search term returns "".
    ''' </summary>
    Public Function CreateSqlWhereLike(ByVal sFields As List(Of String), ByVal sSearchTerm As String, Optional bIncludeWHERE As Boolean = True, Optional bIgnoreID As Boolean = True) As String
        Dim sReturn As String = ""

        If sSearchTerm <> "" Then
            ' Split on one space means two spaces in a row produce an empty term, which becomes
            ' LIKE '%%'.
            Dim sTerms() As String = Split(sSearchTerm, " ")
            For Each sTerm As String In sTerms
                sReturn += "("
                For Each sField As String In sFields
                    If Not (sField = "id" AndAlso bIgnoreID) Then
                        ' A qualified name such as i.description is used as written; a bare column
                        ' is wrapped in brackets.
                        If InStr(sField, ".") > 0 Then
                            sReturn += sField.Trim & " LIKE '%" & sTerm.Replace("'", "''") & "%' OR "
                        Else
                            sReturn += "[" & sField.Trim & "] LIKE '%" & sTerm.Replace("'", "''") & "%' OR "
                        End If
                    End If
                Next
                ' A length of 1 means the first term got only "(" because every field was skipped,
                ' so the partial clause is discarded.
                If sReturn.Length = 1 Then
                    sReturn = ""
                Else
                    ' Drops the trailing " OR " and closes this term's group, ready for the next
                    ' term's AND.
                    sReturn = sReturn.Substring(0, sReturn.Length - " OR ".Length) & ") AND "
                End If
            Next

            ' Removes the final " AND " and wraps all term groups in one pair of parentheses.
            sReturn = IIf(bIncludeWHERE, " WHERE ", "") & " (" & sReturn.Substring(0, sReturn.Length - " AND ".Length) & ")"
        End If

        Return sReturn
    End Function
#End Region
End Module
