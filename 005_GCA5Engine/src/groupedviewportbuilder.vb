' Builds the grouping of a trait viewport's character list for display. BuildGroupedTraits reads
' the viewport's ordering and grouping options, fills MyValuesToGroupBy with the group names in
' display order, and fills MyGroupedTraits with one keyed Collection of traits per name; callers
' read both back through ValuesToGroupBy and GroupedTraits. Traits are pulled one at a time
' through GetTrait, which picks the ordered, direct or plain indexer to match how the list was
' sorted, and are filtered by ItemCanBeField and ValidTrait. Viewport must be set before
' BuildGroupedTraits is called, and every call replaces both results.
Option Strict On


Imports GCA5Engine.modTools
Imports System.Collections.Generic

<Serializable()> _
Public Class GroupedViewportBuilder
	Private MyViewport As TraitViewport
	Private MyTraits As SortedTraitCollection
	''' <summary>
	''' Set once BuildGroupedTraits has applied an order; it is passed to GetTrait so the traits are
	''' read in that order.
	''' </summary>
	Dim DoingOrderBy As Boolean = false
	Private MyValuesToGroupBy As Collection
	Private MyGroupedTraits As Dictionary(of String,Collection)
	Private _OrderBy As String = ""
	Private _ShowHiddenTraits As Boolean = False
	Private _ShowComponents As Boolean = False

	Public Property Viewport() As TraitViewport
		Get
			Return MyViewport
		End Get
		Set(value As TraitViewport)
			MyViewport = value
		End Set
	End Property

	Public Property OrderBy() As String
		Get
			Return _OrderBy
		End Get
		Set(ByVal value As String)
			_OrderBy = value
		End Set
	End Property

	Public Property ShowHiddenTraits() As Boolean
		Get
			Return _ShowHiddenTraits
		End Get
		Set(ByVal value As Boolean)
			_ShowHiddenTraits = value
		End Set
	End Property

	Public Property ShowComponents() As Boolean
		Get
			Return _ShowComponents
		End Get
		Set(ByVal value As Boolean)
			_ShowComponents = value
		End Set
	End Property

	''' <summary>
	''' The index is 1-based, since callers loop from 1 to MyTraits.Count. An active order takes
	''' precedence over user ordering, and with neither the default indexer is used.
	''' </summary>
	Private Function GetTrait(ByVal curTrait as Integer, DoingOrderBy As Boolean) As GCATrait
		if DoingOrderBy Then
			Return MyTraits.OrderedItem(curTrait)
		ElseIf MyViewport.Parent.AllowUserTraitOrdering Then
			Return MyTraits.DirectItem(curTrait)
		Else
	  	Return MyTraits.Item(curTrait)
		End If
	End Function

	Private Function ValidTrait(curItem As GCATrait) As Boolean
		' A trait with any non-empty hide tag is rejected unless ShowHiddenTraits is on.
		if Not((curItem.TagItem("hide") = "") orelse (me.ShowHiddenTraits)) then Return False
		Return True
	End Function

	Private Function ItemCanBeField(curItem As GCATrait) As Boolean
		if Not(me.ValidTrait(curItem)) then return False
		Dim curteacherkey As String

		' Only top-level traits qualify; anything with a parent key is left out.
		if Not(curItem.ParentKey = "") then Return False
		' With ShowComponents on, a trait whose keep tag is set is dropped when the item stored
		' under "k" plus that tag is of the viewport's own trait type; for example, keep 12 looks
		' up k12. The lookup expects that key to exist in Parent.Items.
		If Me.ShowComponents AndAlso Not (curItem.TagItem("keep") = "") Then
			curteacherkey = "k" & curItem.TagItem("keep")
			If MyViewport.Parent.Items.Item(curteacherkey).ItemType = MyViewport.Definition.TraitType Then
				Return False
			End If
		End If
		Return True
	End Function

	Public Function ValuesToGroupBy() As Collection
		Return MyValuesToGroupBy
	End Function
  
	Public Function GroupedTraits() As Dictionary(of String,Collection)
		Return MyGroupedTraits
	End Function

''' <summary>
''' Starts with empty results, so the accessors return empty collections before the first build.
''' </summary>
Public Sub New()
	DoingOrderBy = False
	Me.OrderBy = ""
	Me.ShowHiddenTraits = False
	Me.ShowComponents = False
	MyValuesToGroupBy = New Collection
	MyGroupedTraits = New Dictionary(of String,Collection)
End Sub

Public Sub BuildGroupedTraits()
	MyValuesToGroupBy = New Collection
	' Group names match regardless of case here, in line with the case-insensitive keys of the VB
	' Collection that holds MyValuesToGroupBy.
	MyGroupedTraits = New Dictionary(of String,Collection)(System.StringComparer.OrdinalIgnoreCase)
	' Only trait types whose enum value lies between Trait and Technique inclusive are grouped;
	' any other type leaves both results empty.
	if CInt(MyViewport.Definition.TraitType) > CInt(GCATraitType.Technique) then Exit Sub
	if CInt(MyViewport.Definition.TraitType) < CInt(GCATraitType.Trait) then Exit Sub
  
  MyTraits = MyViewport.CharacterList
	Dim curitem As GCATrait
	Dim curgroup As Collection
	Dim index as integer
	Dim valuetotag As String
	Dim groupbycat As Boolean = false
	Dim groupbytag As Boolean = false
	Dim displaytagname As String = ""
	Dim completeheader As Boolean = True
	Dim specifiedvaluesonly As Boolean = false
	Dim catstocheck As String = ""
	Dim groupsatend As Boolean = false
	Dim finalgroupfound As Boolean

	DoingOrderBy = False
	' An explicit OrderBy overrides the definition's DefaultOrderBy, and either one makes GetTrait
	' use OrderedItem. OrderItems runs even when no order is set.
	If Me.OrderBy <> "" Then
		MyTraits.orderby(Me.OrderBy)
		doingorderby = True
	ElseIf MyViewport.Definition.DefaultOrderBy <> "" Then
		MyTraits.orderby(MyViewport.Definition.DefaultOrderBy)
		DoingOrderBy = True
	End If
	MyTraits.OrderItems()

	' save the identifiers of the items to group by
	
	' first get the method to group values
	groupbycat = False
	groupbytag = False
	specifiedvaluesonly = False
	catstocheck = ""
	groupsatend = False
	With MyViewport.Display.GroupingOptions
		If .GroupingType = ViewportGroupingType.ByCategory Then
			groupbycat = True
			If .SpecifiedValuesOnly Then
				specifiedvaluesonly = True
				catstocheck = .SpecifiedValuesList
				If .GroupsAtEnd Then
					groupsatend = True
				End If
			End If
		End If
		If .GroupingType = ViewportGroupingType.ByTag Then
			groupbytag = True
			If .SpecifiedValuesOnly Then
				specifiedvaluesonly = True
				catstocheck = .SpecifiedValuesList
				If .GroupsAtEnd Then
					groupsatend = True
				End If
			End If
		End If
	End With

	finalgroupfound = False
	If groupbycat Then
  	finalgroupfound = False
    ' Each category name becomes a group, or only the names found in SpecifiedValuesList when
    ' SpecifiedValuesOnly is set.
    for each curcat as Category in MyViewport.CharacterCats
			If specifiedvaluesonly Then
				If InCat(curcat.Name, catstocheck) Then
					'add to the list of values to group
		     	MyValuesToGroupBy.Add(curcat.Name, curcat.Name)
					'create a new collection for this group
					curgroup = new Collection
					MyGroupedTraits.Add(curcat.Name, curgroup)
				End If
			Else
         	MyValuesToGroupBy.Add(curcat.Name, curcat.Name)
					'create a new collection for this group
					curgroup = new Collection
					MyGroupedTraits.Add(curcat.Name, curgroup)
			End If
	  Next  ' cycle through all cats
    
    ' A blank group exists after this point. With specified values, it collects traits that miss
    ' at least one listed category.
    If Not(MyValuesToGroupBy.Contains("")) Then
			MyValuesToGroupBy.Add("", "")
      curgroup = new Collection
			MyGroupedTraits.Add("", curgroup)
    End If
      
    'now cycle through traits assigning them to the groups
		index = 1
  	' A trait joins every group whose name InCat finds in its cat tag, so it can sit in several
  	' groups; the Contains check keeps one entry per CollectionKey.
  	do while index <= MyTraits.Count
      curitem = GetTrait(index, doingorderby)
			If Me.ItemCanBeField(curitem) Then   ' if the trait should be included, so valid parent and ok to show hidden and/or components
      	catstocheck = curitem.TagItem("cat")
		    'for each possible group
				For each valuetotag In MyValuesToGroupBy
					If InCat(valuetotag, catstocheck) Then 
						curgroup = MyGroupedTraits.Item(valuetotag)                
						If Not(curgroup.Contains(curitem.CollectionKey)) Then
							curgroup.Add(curitem, curitem.CollectionKey)
						End If
					ElseIf specifiedvaluesonly Then
						curgroup = MyGroupedTraits.Item("")
						If Not(curgroup.Contains(curitem.CollectionKey)) Then
							curgroup.Add(curitem, curitem.CollectionKey)
						End If
					end if
		    Next 'each possible cat
      End If
      index += 1 
    Loop 'each trait item
  
  	' clear out all traits found in the specific groups if we only want the groups at the end
		if specifiedvaluesonly Then 
			curgroup = MyGroupedTraits.Item("")
			For each valuetotag In MyValuesToGroupBy
				If Not(valuetotag = "") Then 
			  	For each curitem In MyGroupedTraits.Item(valuetotag)
			   		if curgroup.Contains(curitem.CollectionKey) then curgroup.Remove(curitem.CollectionKey)
		 			Next 'each item in sub group
				End If
			Next
		End If
    
	End If 'group by cat


	If groupbytag Then
		' Starts True and is cleared as soon as a new group value is not numeric; it chooses
		' between numeric and string sorting below.
		finalgroupfound = True
		displaytagname = Viewport.Display.GroupingOptions.SpecifiedTag.Trim.ToLower
		completeheader = Viewport.Display.GroupingOptions.IncludeTagPartInHeader
	  ' With no tag named, tag grouping is abandoned and both results stay empty.
	  If displaytagname = "" Then 'if missing the tag
		  groupbytag = False
	  Else ' group by tag is ok
      index = 1
			Do While index <= MyTraits.Count
        curitem = GetTrait(index, doingorderby)
				If Me.ItemCanBeField(curitem) Then   ' if the trait should be included, so valid parent and ok to show hidden and/or components
          ' The trait's value for the chosen tag is its group name, so each trait goes to exactly
          ' one group. A trait without the tag goes to the blank group.
          valuetotag = curitem.TagItem(displaytagname)
		    	If specifiedvaluesonly Then 'only want to sort by the cats specified
        		' With specified values, a tag value that InCatStripContainers does not find in
        		' the list sends the trait to the blank group instead.
        		If InCatStripContainers(valuetotag, catstocheck) Then 'check for the cat
           		if MyValuesToGroupBy.Contains(valuetotag) Then
		          	curgroup = MyGroupedTraits.Item(valuetotag)
    	        	If Not(curgroup.Contains(curitem.CollectionKey)) Then
      	     			curgroup.Add(curitem, curitem.CollectionKey)
        	    	End If
          	Else 
            	curgroup = New Collection
            	curgroup.Add(curitem, curitem.CollectionKey)
            	MyGroupedTraits.Add(valuetotag, curgroup)
							MyValuesToGroupBy.Add(valuetotag, valuetotag)
							' An empty or non-numeric value rules out numeric sorting of the group
							' names.
							If IsNumeric(valuetotag) Then
							Else
								finalgroupfound = False
							End If
						End If
					  Else	'otherwise we want the blank group 
            	valuetotag = ""
           		if MyValuesToGroupBy.Contains(valuetotag) Then
		          	curgroup = MyGroupedTraits.Item(valuetotag)
    	        	If Not(curgroup.Contains(curitem.CollectionKey)) Then
      	     			curgroup.Add(curitem, curitem.CollectionKey)
        	    	End If
          	Else 
            	curgroup = New Collection
            	curgroup.Add(curitem, curitem.CollectionKey)
            	MyGroupedTraits.Add(valuetotag, curgroup)
							MyValuesToGroupBy.Add(valuetotag, valuetotag)
							If IsNumeric(valuetotag) Then
							Else
								finalgroupfound = False
							End If
						End If
					  End If
		    	Else  '  we are not limited to specified cats
           	if MyValuesToGroupBy.Contains(valuetotag) Then
		          	curgroup = MyGroupedTraits.Item(valuetotag)
    	        	If Not(curgroup.Contains(curitem.CollectionKey)) Then
      	     			curgroup.Add(curitem, curitem.CollectionKey)
        	    	End If
          	Else 
            	curgroup = New Collection
            	curgroup.Add(curitem, curitem.CollectionKey)
            	MyGroupedTraits.Add(valuetotag, curgroup)
							MyValuesToGroupBy.Add(valuetotag, valuetotag)
							If IsNumeric(valuetotag) Then
							Else
								finalgroupfound = False
							End If
						End If
		    	end if
			  End If
      	index +=1    
      Loop 'each item in mytraits
      
			'clear out all items found in the other groups
			if specifiedvaluesonly AndAlso MyGroupedTraits.ContainsKey("") Then 
				curgroup = MyGroupedTraits.Item("")
				For each valuetotag In MyValuesToGroupBy
					If Not(valuetotag = "") Then
 				  	For each curitem In MyGroupedTraits.Item(valuetotag)
 		   		 		if curgroup.Contains(curitem.CollectionKey) then curgroup.Remove(curitem.CollectionKey)
   				 	Next 'each item in sub group
			  	End If
        Next ' each value in tag
 		  End If

			'if all the group values are numbers, sort them numerically, otherwise alphabetically
			if finalgroupfound Then 
				' Example: values 10, 2 and 2.0 sort to 2, 2, 10. The rebuild then takes, for each
				' sorted number, the first original string with that value not yet added, which
				' gives 2, 2.0, 10. With no values, ReDim yields an empty array and nothing is
				' added.
				Dim values() As Double
        Redim values(MyValuesToGroupBy.Count - 1)
	  		For index = 0 to Ubound(values)
			  	values(index) = CDbl(MyValuesToGroupBy.Item(index + 1))
      	Next
			  SortDoubleArray(values)
				Dim oldvalues As Collection = MyValuesToGroupBy
        MyValuesToGroupBy = New Collection
	  		For index = 0 to Ubound(values)
					For each valuetotag In oldvalues
						If CDbl(valuetotag) = values(index) AndAlso Not(MyValuesToGroupBy.Contains(valuetotag)) Then
							MyValuesToGroupBy.Add(valuetotag, valuetotag)
							Exit For
						End If
					Next
      	Next
			Else
				' Otherwise the names, including the blank one, are rebuilt in the enumeration
				' order of SortedStringCollection.
				Dim sortedvalues As New SortedStringCollection
				For each valuetotag In MyValuesToGroupBy
					sortedvalues.Add(valuetotag, valuetotag)
				Next
				MyValuesToGroupBy = New Collection
				For each valuetotag In sortedvalues
					MyValuesToGroupBy.Add(valuetotag, valuetotag)
				Next
			End If
		
		End If  'valid field to groupby
	End If ' group by tag

End Sub
End Class
