Imports System.IO
Imports System.Xml

Namespace Autodesk.RevitAddIns

    ''' <summary>
    ''' Defines a class which maps .xml-files holding RevitAddInItems e.g. RevitAddIn, RevitAddInCommand, RevitDBApplication to classes
    ''' </summary>
    Partial Public Class RevitAddInManifest

#Region "Class member variables"
        ''' <summary>
        ''' Holds the filename property
        ''' </summary>
        ''' <remarks></remarks>
        Private m_fileName As String
        ''' <summary>
        ''' Hold the full name the manifest is saved under including path
        ''' </summary>
        Private m_fullName As String

        ''' <summary>
        ''' Holds an internally used XmlDocument
        ''' </summary>
        Private m_xdoc As XmlDocument

        ''' <summary>
        ''' Holds the addin applications
        ''' </summary>
        Private m_addInApplications As List(Of RevitAddInApplication)

        ''' <summary>
        ''' Holds the addin commands
        ''' </summary>
        Private m_addInCommands As List(Of RevitAddInCommand)

        ''' <summary>
        ''' Holds the DB applications
        ''' </summary>
        Private m_addInDBApplications As List(Of RevitAddInDBApplication)

        ''' <summary>
        ''' True if the manifest holds an internal addin
        ''' </summary>
        ''' <remarks></remarks>
        Private m_isInternalAddIn As Boolean

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Creates a manifest which is not yet bound to a file
        ''' </summary>
        Public Sub New()
            ' The cast selects the overload taking a String, which plain Nothing could not pick
            ' unambiguously.
            Me.New(CType(Nothing, String))
        End Sub

        ''' <summary>
        ''' Creates a manifest bound to the given file name, with empty lists
        ''' </summary>
        Public Sub New(ByVal fileName As String)
            m_fullName = fileName
            m_fileName = Path.GetFileName(fileName)
            m_addInApplications = New List(Of RevitAddInApplication)
            m_addInCommands = New List(Of RevitAddInCommand)
            m_addInDBApplications = New List(Of RevitAddInDBApplication)
        End Sub

#End Region

#Region "Class properties"

        ''' <summary>
        ''' Readonly property to provide the filename without path of the manifest 
        ''' </summary>
        Public ReadOnly Property Name As String
            Get
                Return m_fileName
            End Get
        End Property

        ''' <summary>
        ''' Readonly property to provide the full filename incl path of the manifest 
        ''' </summary>
        Public ReadOnly Property FullName As String
            Get
                ' Set from the file's full path after a successful SaveAs.
                Return m_fullName
            End Get
        End Property

        ''' <summary>
        ''' Readonly property to provide access the Revit AddIn Applications defined in the manifest
        ''' </summary>
        Public ReadOnly Property AddInApplications As List(Of RevitAddInApplication)
            Get
                ' Returns the live list, so callers adding or removing items change what Save
                ' writes.
                Return Me.m_addInApplications
            End Get
        End Property

        ''' <summary>
        ''' Readonly property to provide access the Revit AddIn DB Applications defined in the manifest
        ''' </summary>
        Public ReadOnly Property AddInDBApplications As List(Of RevitAddInDBApplication)
            Get
                Return Me.m_addInDBApplications
            End Get
        End Property

        ''' <summary>
        ''' Readonly property to provide access the Revit AddIn Commands defined in the manifest
        ''' </summary>
        Public ReadOnly Property AddInCommands As List(Of RevitAddInCommand)
            Get
                Return Me.m_addInCommands
            End Get
        End Property

#End Region

#Region "Class methods"
        '''<summary>
        ''' Saves the RevitAddInManifest to disk under current name and path
        ''' </summary>
        Public Sub Save()
            ' FullName must already be set; an empty name makes SaveAs throw
            ' ArgumentNullException.
            SaveAs(m_fullName)
        End Sub

        ''' <summary>
        ''' Saves the RevitAddInManifest to disk under given name and optionally new path
        ''' </summary>
        ''' <param name="fileName">New file name and path of the manifest file. Must have the extension .addin. The path should exist.</param>
        Public Sub SaveAs(ByVal fileName As String)
            Dim myFileInfo As FileInfo
            Dim myXmlWriter As XmlTextWriter

            'check arguments and state, we don't want unexpected exceptions since they are hard to trace in a windows installer
            If (String.IsNullOrEmpty(fileName)) Then Throw New ArgumentNullException("attempt to save a manifest to an empty filename")
            ' The extension check ignores case, so "Tool.ADDIN" is accepted.
            If (Not fileName.ToLower.EndsWith(RevitAddInConstants.ADDIN)) Then Throw New ArgumentException("Invalid filename (must have an extension of .addin" & " '" & fileName)

            ' FileInfo rejects a malformed path here, before any file is touched.
            myFileInfo = New FileInfo(fileName)
            ' A fresh document is needed on every save, because BuildXmlDocument appends a root
            ' element and an XmlDocument accepts only one document element.
            Me.m_xdoc = New XmlDocument

            ' With all three lists empty nothing is written. An existing file stays untouched and
            ' Name and FullName keep their old values.
            If BuildXmlDocument() Is Nothing Then
                'nothing to save
                myFileInfo = Nothing
                Me.m_xdoc = Nothing
                Return
            End If

            ' A read-only or hidden attribute on an existing file would make the overwrite below
            ' fail.
            If (File.Exists(fileName)) Then
                File.SetAttributes(fileName, FileAttributes.Normal)
            End If

            ' False means the file is truncated and rewritten, not appended to.
            Dim sw As TextWriter = New StreamWriter(fileName, False)
            myXmlWriter = New XmlTextWriter(sw)
            myXmlWriter.Formatting = Formatting.Indented

            m_xdoc.Save(myXmlWriter)
            ' Closing the XmlTextWriter flushes it and also closes the StreamWriter underneath.
            myXmlWriter.Close()

            'done, we can set initialized member variables now... 
            m_fullName = myFileInfo.FullName
            m_fileName = Path.GetFileName(myFileInfo.FullName)
        End Sub

        ''' <summary>
        ''' Loads a manifest file to the current manifest object
        ''' </summary>
        Friend Sub Load()
            Dim sr As TextReader
            Dim lookat As XmlAttribute

            Me.m_xdoc = New XmlDocument
            ' m_fullName must be set before Load is called; the reader opens that path.
            sr = New StreamReader(Me.m_fullName)
            Try
                Dim doc As XDocument
                ' LoadOptions.None drops whitespace between elements, so the loop below sees only
                ' elements and comments. Whitespace text nodes would fail the element name check
                ' and reject the file.
                doc = XDocument.Load(sr, LoadOptions.None)
                'close the streamreader before XmlDocument.Load(...) is executed, otherwise file will be locked and cannot be written later on
                sr.Close()
                Me.m_xdoc.Load(doc.CreateReader)
                Dim root As XmlElement = m_xdoc.DocumentElement
                ' The old root name is still accepted on load, but BuildXmlDocument always writes
                ' ROOT_ELEMENT_NAME, so saving a loaded file moves it to the current root name.
                If Not root.Name.Equals(RevitAddInConstants.ROOT_ELEMENT_NAME) AndAlso
                   Not root.Name.Equals(RevitAddInConstants.ROOT_ELEMENT_NAME_OLD) Then
                    Throw New ArgumentException(GetErrorMessage(ManifestErrorKind.Manifest, root.Name))
                End If

                ' Comments count as children here, so a root holding only comments passes this
                ' check and loads with all three lists empty.
                If (root.ChildNodes.Count = 0) Then
                    Throw New ArgumentException("Invalid manifest file, root has no child elements")
                End If

                ' The lists are cleared only after the root element has been validated, so a file
                ' with a wrong root leaves the previous entries in place. An exception later in
                ' the loop leaves the lists holding only the entries read before it.
                Me.AddInApplications.Clear()
                Me.AddInCommands.Clear()
                Me.AddInDBApplications.Clear()

                For Each node As XmlNode In root.ChildNodes
                    ' Comments are skipped. Any other non-element node, such as text, has a name
                    ' like "#text" and is rejected below.
                    If node.NodeType = XmlNodeType.Comment Then Continue For
                    If Not node.Name.Equals(RevitAddInConstants.ADD_IN_ELEMENT_NAME) Then
                        Throw New ArgumentException(GetErrorMessage(ManifestErrorKind.AddInElement, node.Name))
                    End If
                    ' Exactly one attribute is required, and only its value is compared; its name
                    ' is not read.
                    If node.Attributes.Count <> 1 Then
                        Throw New ArgumentException(GetErrorMessage(ManifestErrorKind.AddInElement, node.Name))
                    End If
                    lookat = node.Attributes.Item(0)
                    If lookat.Value.Equals(RevitAddInConstants.TYPE_ATTRIBUTE_VALUE_RVTADDIN) Then
                        AddApplicationFromNode(node)
                    ElseIf lookat.Value.Equals(RevitAddInConstants.TYPE_ATTRIBUTE_VALUE_RVTCMD) Then
                        AddCommandFromNode(node)
                    ElseIf lookat.Value.Equals(RevitAddInConstants.TYPE_ATTRIBUTE_VALUE_RVTDBPLUGIN) Then
                        AddDBApplicationFromNode(node)
                    Else
                        ' An unknown type value rejects the whole file rather than skipping the
                        ' entry.
                        Throw New ArgumentException(GetErrorMessage(ManifestErrorKind.CommandElement, lookat.Value))
                    End If
                Next
            Finally
                ' Closing again here covers exceptions thrown before the reader was closed above.
                ' Closing a StreamReader twice does not throw.
                sr.Close()
            End Try
        End Sub

        ''' <summary>
        ''' adds a RevitAdd to the manifest
        ''' </summary>
        ''' <param name="addin"></param>
        Friend Sub addAddIn(ByVal addin As RevitAddInItem)
            ' Commands are tested first; an item of none of the three types is ignored without
            ' error.
            If (TypeOf (addin) Is RevitAddInCommand) Then
                Me.AddInCommands.Add(DirectCast(addin, RevitAddInCommand))
            ElseIf (TypeOf (addin) Is RevitAddInApplication) Then
                Me.AddInApplications.Add(DirectCast(addin, RevitAddInApplication))
            ElseIf (TypeOf (addin) Is RevitAddInDBApplication) Then
                Me.AddInDBApplications.Add(DirectCast(addin, RevitAddInDBApplication))
            End If
        End Sub

        ''' <summary>
        ''' removes a RevitAdd to the manifest
        ''' </summary>
        ''' <param name="addin"></param>
        Friend Sub removeAddIn(ByVal addin As RevitAddInItem)
            If (TypeOf (addin) Is RevitAddInCommand) Then
                ' List.Remove uses the item's own Equals, not RevitAddInItemComparer as
                ' addInExists does.
                Me.AddInCommands.Remove(DirectCast(addin, RevitAddInCommand))
            ElseIf (TypeOf (addin) Is RevitAddInApplication) Then
                Me.AddInApplications.Remove(DirectCast(addin, RevitAddInApplication))
            ElseIf (TypeOf (addin) Is RevitAddInDBApplication) Then
                Me.AddInDBApplications.Remove(DirectCast(addin, RevitAddInDBApplication))
            End If
        End Sub

        ''' <summary>
        ''' determines if the submitted addin exists already in the manifest
        ''' </summary>
        ''' <param name="addin"></param>
        ''' <returns></returns>
        Friend Function addInExists(ByVal addin As RevitAddInItem) As Boolean
            Dim comparer As New RevitAddInItemComparer
            ' All three lists are searched with RevitAddInItemComparer, so a match is found
            ' whichever list holds the item.
            If (Me.AddInCommands.Cast(Of RevitAddInItem)().Contains(addin, comparer)) Then Return True
            If (Me.AddInApplications.Cast(Of RevitAddInItem)().Contains(addin, comparer)) Then Return True
            Return Me.AddInDBApplications.Cast(Of RevitAddInItem)().Contains(addin, comparer)
        End Function

        ''' <summary>
        ''' Marks the manifest as a manifest holding an internal Revit AddIn
        ''' </summary>
        ''' <value></value>
        Friend Property IsInternalAddIn As Boolean
            Get
                Return Me.m_isInternalAddIn
            End Get
            Set(ByVal value As Boolean)
                ' Only affects items created by later loads; items already in the lists keep their
                ' own value.
                Me.m_isInternalAddIn = value
            End Set
        End Property

        ''' <summary>
        ''' Returns a list of RevitAddInItem which represents the aggregated list of addin applications, commands and DB applications
        ''' </summary>
        ''' <returns>List of AddinApplications and commands</returns>
        ''' <remarks>Allows easy finding/removing addins of desired AddInState</remarks>
        Friend Function getAddInItems() As List(Of RevitAddInItem)
            ' Returns a new list in the order applications, commands, DB applications. Removing
            ' from it does not change the manifest; use removeAddIn for that.
            Dim result As New List(Of RevitAddInItem)
            If Me.AddInApplications.Count > 0 Then
                result.AddRange(Me.AddInApplications.ToArray())
            End If
            If Me.AddInCommands.Count > 0 Then
                result.AddRange(Me.AddInCommands.ToArray())
            End If
            If Me.AddInDBApplications.Count > 0 Then
                result.AddRange(Me.AddInDBApplications.ToArray())
            End If
            Return result
        End Function

        ''' <summary>
        ''' build the xml-document from the object tree
        ''' </summary>
        ''' <returns>The document, or Nothing if there is nothing to add</returns>
        Private Function BuildXmlDocument() As XmlDocument
            Dim result As XmlNode

            If (Me.m_addInApplications.Count + Me.m_addInCommands.Count + Me.m_addInDBApplications.Count < 1) Then
                'nothing to add
                Return Nothing
            End If

            'set the root element
            result = m_xdoc.AppendChild(m_xdoc.CreateElement(RevitAddInConstants.ROOT_ELEMENT_NAME))

            'add the applications
            For Each addin As RevitAddInApplication In Me.m_addInApplications
                ' Entries are written as applications, then DB applications, then commands,
                ' whatever order they were added in.
                Dim myAppElement As XmlElement = m_xdoc.CreateElement(RevitAddInConstants.ADD_IN_ELEMENT_NAME)
                myAppElement.SetAttribute(RevitAddInConstants.TYPE_ATTRIBUTE_NAME, RevitAddInConstants.TYPE_ATTRIBUTE_VALUE_RVTADDIN)
                ' The element is attached before its children are added; the child order comes
                ' from the Add...Node methods.
                result.AppendChild(myAppElement)
                AddApplicationNode(myAppElement, addin)
            Next

            'add the dbApplications
            For Each addin As RevitAddInDBApplication In Me.m_addInDBApplications
                Dim myAppElement As XmlElement = m_xdoc.CreateElement(RevitAddInConstants.ADD_IN_ELEMENT_NAME)
                myAppElement.SetAttribute(RevitAddInConstants.TYPE_ATTRIBUTE_NAME, RevitAddInConstants.TYPE_ATTRIBUTE_VALUE_RVTDBPLUGIN)
                result.AppendChild(myAppElement)
                AddDBApplicationNode(myAppElement, addin)
            Next

            'add the commands
            For Each addin As RevitAddInCommand In Me.m_addInCommands
                Dim myAppElement As XmlElement = m_xdoc.CreateElement(RevitAddInConstants.ADD_IN_ELEMENT_NAME)
                myAppElement.SetAttribute(RevitAddInConstants.TYPE_ATTRIBUTE_NAME, RevitAddInConstants.TYPE_ATTRIBUTE_VALUE_RVTCMD)
                result.AppendChild(myAppElement)
                AddCommandNode(myAppElement, addin)
            Next
            Return m_xdoc
        End Function

        ''' <summary>
        ''' add node common properties to the component which is submitted as a parameter and add it to the manifest
        ''' </summary>
        ''' <param name="parentNode"></param>
        ''' <param name="addin"></param>
        Private Sub AddAddinNode(ByVal parentNode As XmlElement, ByVal addin As RevitAddInItem)
            Dim new_element As XmlElement
            Dim myWarningString As String

            'add assembly
            If (Not String.IsNullOrEmpty(addin.Assembly)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.ASSEMBLY_NODE_NAME)
                new_element.InnerText = addin.Assembly
                parentNode.AppendChild(new_element)
            End If

            'add the addin id
            If (Not String.IsNullOrEmpty(addin.ClientIdString)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.ADD_IN_ID_NODE_NAME)
                new_element.InnerText = addin.ClientIdString
                parentNode.AppendChild(new_element)
            End If

            If (Not String.IsNullOrEmpty(addin.FullClassName)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.FULL_CLASS_NAME_NODE_NAME)
                new_element.InnerText = addin.FullClassName
                parentNode.AppendChild(new_element)
            End If

            'add Warning SuppressDialog for a specific message if warning no is defined
            If (addin.SuppressedWarning <> WarningType.NoWarning) Then
                ' The enum name is written so StringToWarningType can parse it back with
                ' Enum.Parse.
                myWarningString = addin.SuppressedWarning.ToString()
                If (Not String.IsNullOrEmpty(myWarningString)) Then
                    new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.SUPPRESSED_WARNING)
                    new_element.InnerText = myWarningString
                    parentNode.AppendChild(new_element)
                End If
            End If

            If (Not String.IsNullOrEmpty(addin.VendorId)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.VENDOR_ID_NODE_NAME)
                new_element.InnerText = addin.VendorId
                parentNode.AppendChild(new_element)
            End If

            If (Not String.IsNullOrEmpty(addin.VendorDescription)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.VENDOR_DESCRIPTION_NODE_NAME)
                new_element.InnerText = addin.VendorDescription
                parentNode.AppendChild(new_element)
            End If

            If (Not String.IsNullOrEmpty(addin.ProductImage)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.PRODUCT_IMAGE_NAME)
                new_element.InnerText = addin.ProductImage
                parentNode.AppendChild(new_element)
            End If

            If (Not String.IsNullOrEmpty(addin.ProductDescription)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.PRODUCT_DESCRIPTION_NAME)
                new_element.InnerText = addin.ProductDescription
                parentNode.AppendChild(new_element)
            End If

            If (Not String.IsNullOrEmpty(addin.ProductVersion)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.PRODUCT_VERSION_NAME)
                new_element.InnerText = addin.ProductVersion
                parentNode.AppendChild(new_element)
            End If

            ' Only False is written: a manifest without the element reads as True.
            If (Not addin.AllowLoadingIntoExistingSession) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.ALLOW_LOAD_INTO_EXISTING_SESSION)
                new_element.InnerText = "FALSE"
                parentNode.AppendChild(new_element)
            End If
        End Sub

        ''' <summary>
        ''' add node common properties of an application to the component which is submitted as a parameter and add it to the manifest
        ''' </summary>
        ''' <param name="parentNode"></param>
        ''' <param name="addin"></param>
        Private Sub AddApplicationNode(ByVal parentNode As XmlElement, ByVal addin As RevitAddInApplication)
            'add name
            If (Not String.IsNullOrEmpty(addin.Name)) Then
                ' For applications the name precedes the common elements; for commands the common
                ' elements come first.
                Dim new_element As XmlElement = Me.m_xdoc.CreateElement(RevitAddInConstants.NAME_NODE_NAME)
                new_element.InnerText = addin.Name
                parentNode.AppendChild(new_element)
            End If
            AddAddinNode(parentNode, addin)
        End Sub

        ''' <summary>
        ''' add node common properties of a DB application to the component which is submitted as a parameter and add it to the manifest
        ''' </summary>
        ''' <param name="parentNode"></param>
        ''' <param name="addin"></param>
        Private Sub AddDBApplicationNode(ByVal parentNode As XmlElement, ByVal addin As RevitAddInDBApplication)
            Dim new_element As XmlElement

            'add name
            If (Not String.IsNullOrEmpty(addin.Name)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.NAME_NODE_NAME)
                new_element.InnerText = addin.Name
                parentNode.AppendChild(new_element)
            End If

            ' This element is written for every DB application, true or false, unlike the optional
            ' elements elsewhere.
            If (addin.LoadInRevitWorker) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.REVIT_ADD_IN_DB_LOAD_IN_WORKER_NAME)
                new_element.InnerText = RevitAddInConstants.REVIT_ADD_IN_DB_LOAD_IN_WORKER_NAME_TRUE
            Else
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.REVIT_ADD_IN_DB_LOAD_IN_WORKER_NAME)
                new_element.InnerText = RevitAddInConstants.REVIT_ADD_IN_DB_LOAD_IN_WORKER_NAME_FALSE
            End If
            parentNode.AppendChild(new_element)
            AddAddinNode(parentNode, addin)
        End Sub

        ''' <summary>
        ''' add node common properties of a command entity to the component which is submitted as a parameter and add it to the manifest
        ''' </summary>
        ''' <param name="parentNode"></param>
        ''' <param name="addin"></param>
        Private Sub AddCommandNode(ByVal parentNode As XmlElement, ByVal addin As RevitAddInCommand)
            Dim new_element As XmlElement

            'add common addin node information
            AddAddinNode(parentNode, addin)

            'add text
            If Not (String.IsNullOrEmpty(addin.Text)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.TEXT_NODE_NAME)
                new_element.InnerText = addin.Text
                parentNode.AppendChild(new_element)
            End If

            'add description
            If Not (String.IsNullOrEmpty(addin.Description)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.DESCRIPTION_NODE_NAME)
                new_element.InnerText = addin.Description
                parentNode.AppendChild(new_element)
            End If

            'add largeImage if defined
            If Not (String.IsNullOrEmpty(addin.LargeImage)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.LARGE_IMAGE_NODE_NAME)
                new_element.InnerText = addin.LargeImage
                parentNode.AppendChild(new_element)
            End If

            'add longDescription if defined
            If Not (String.IsNullOrEmpty(addin.LongDescription)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.LONG_DESCRIPTION_NODE_NAME)
                new_element.InnerXml = addin.LongDescription
                parentNode.AppendChild(new_element)
            End If

            'add tooltipImage if defined
            If Not (String.IsNullOrEmpty(addin.TooltipImage)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.TOOLTIP_IMAGE_NODE_NAME)
                new_element.InnerText = addin.TooltipImage
                parentNode.AppendChild(new_element)
            End If

            'add availability class name if defined
            If Not (String.IsNullOrEmpty(addin.AvailabilityClassName)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.AVAILABILITY_CLASS_NAME_NODE_NAME)
                new_element.InnerText = addin.AvailabilityClassName
                parentNode.AppendChild(new_element)
            End If

            'add visibility modes and disciplines, one node per flag
            Dim myVisibilityModeString As String = addin.VisibilityMode.ToString()
            Dim myDisciplineString As String = addin.Discipline.ToString()
            Dim myEnumStrings As String() = New String() {myVisibilityModeString, myDisciplineString}
            Dim myEnumIndex As Integer = 0
            For Each myEnumString As String In myEnumStrings
                If Not (String.IsNullOrEmpty(myEnumString)) Then
                    Dim mySeparator As String = RevitAddInConstants.NODE_SEPARATOR
                    Dim mySeparatorArray() As Char = mySeparator.ToCharArray()
                    Dim myValueStrings As String() = myEnumString.Replace(RevitAddInConstants.NODE_SEPARATOR_NULL, RevitAddInConstants.NODE_SEPARATOR).Split(mySeparatorArray)
                    Dim myValueEnumerator As IEnumerator = myValueStrings.GetEnumerator()
                    myValueEnumerator.Reset()
                    While myValueEnumerator.MoveNext()
                        Dim myValueString As String = CStr(myValueEnumerator.Current)
                        If myEnumIndex > 0 Then
                            new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.DISCIPLINE_NODE_NAME)
                        Else
                            new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.VISIBILITY_MODE_NODE_NAME)
                        End If
                        new_element.InnerText = myValueString
                        parentNode.AppendChild(new_element)
                    End While
                End If
                myEnumIndex += 1
            Next

            'add languageType
            If Not (String.IsNullOrEmpty(addin.LanguageTypeString)) Then
                new_element = Me.m_xdoc.CreateElement(RevitAddInConstants.LANGUAGE_TYPE_NODE_NAME)
                new_element.InnerText = addin.LanguageTypeString
                parentNode.AppendChild(new_element)
            End If
        End Sub


        ''' <summary>
        ''' Handles Autodesk.RevitAddIns.RevitAddInConstants.ADD_IN_ELEMENT_NAME node for Autodesk.RevitAddIns.RevitAddInApplication
        ''' </summary>
        ''' <param name="node">Autodesk.RevitAddIns.RevitAddInConstants.ADD_IN_ELEMENT_NAME node of a Manifest element.</param>
        Private Sub AddApplicationFromNode(ByVal node As XmlNode)
            Dim addin As RevitAddInApplication = New RevitAddInApplication
            ReadApplicationProperties(addin, node)
            ' Items copy the manifest's flag when they are read, so IsInternalAddIn must be set
            ' before Load. Changing it later does not update loaded items.
            addin.IsInternalAddIn = Me.IsInternalAddIn
            Me.AddInApplications.Add(addin)
        End Sub

        ''' <summary>
        ''' Handles Autodesk.RevitAddIns.RevitAddInConstants.ADD_IN_ELEMENT_NAME node for Autodesk.RevitAddIns.RevitAddInDBApplication
        ''' </summary>
        ''' <param name="node">Autodesk.RevitAddIns.RevitAddInConstants.ADD_IN_ELEMENT_NAME node of a Manifest element.</param>
        Private Sub AddDBApplicationFromNode(ByVal node As XmlNode)
            Dim addin As RevitAddInDBApplication
            addin = New RevitAddInDBApplication
            ReadDBApplicationProperties(addin, node)
            addin.IsInternalAddIn = Me.IsInternalAddIn
            Me.AddInDBApplications.Add(addin)
        End Sub

        ''' <summary>
        ''' Handles Autodesk.RevitAddIns.RevitAddInConstants.ADD_IN_ELEMENT_NAME node for Autodesk.RevitAddIns.RevitAddInCommand
        ''' </summary>
        ''' <param name="node">Autodesk.RevitAddIns.RevitAddInConstants.ADD_IN_ELEMENT_NAME node of a Manifest element.</param>
        Private Sub AddCommandFromNode(ByVal node As XmlNode)
            Dim addin As RevitAddInCommand
            addin = New RevitAddInCommand
            ReadCommandProperties(addin, node)
            addin.IsInternalAddIn = Me.IsInternalAddIn
            Me.AddInCommands.Add(addin)
        End Sub

        ''' <summary>
        ''' Retrieves the addin xml node properties of Autodesk.RevitAddIns.RevitAddInItem class defined in node 
        ''' </summary>
        ''' <param name="addin">Autodesk.RevitAddIns.RevitAddInItem object where properties are set</param>
        ''' <param name="node">input node to be processed</param>
        Private Sub ReadCommonProperties(ByVal addin As RevitAddInItem, ByVal node As XmlNode)
            Dim node2 As XmlNode

            'kill the contents, so read settings are the real ones
            addin.ClientIdString = Nothing

            For Each node2 In node.ChildNodes
                If node2.Name = RevitAddInConstants.ASSEMBLY_NODE_NAME AndAlso node2.InnerText IsNot Nothing Then
                    addin.Assembly = CleanXmlTag(node2.InnerText)
                End If
                ' Both element names fill the same id. GUID text sets AddInId and leaves
                ' ClientIdString empty. Other text, e.g. "MyTool", keeps AddInId as Guid.Empty and
                ' stores "MyTool" in ClientIdString.
                If node2.Name = RevitAddInConstants.CLIENT_ID_NODE_NAME OrElse node2.Name = RevitAddInConstants.ADD_IN_ID_NODE_NAME Then
                    addin.ClientIdString = String.Empty
                    Try
                        If Not (String.IsNullOrEmpty(node2.InnerText)) Then
                            addin.AddInId = New Guid(node2.InnerText)
                        Else
                            addin.AddInId = Guid.Empty
                        End If
                    Catch ex As FormatException
                        'was not a guid in the first place, assign it to the string property
                        addin.AddInId = Guid.Empty
                        addin.ClientIdString = node2.InnerText
                    End Try
                End If
                If node2.Name = RevitAddInConstants.FULL_CLASS_NAME_NODE_NAME Then
                    addin.FullClassName = node2.InnerText.Trim()
                End If
                If node2.Name = RevitAddInConstants.SUPPRESSED_WARNING AndAlso Not String.IsNullOrEmpty(node2.InnerText) Then
                    addin.SuppressedWarning = StringToWarningType(node2.InnerText)
                End If
                If node2.Name = RevitAddInConstants.VENDOR_ID_NODE_NAME Then
                    addin.VendorId = node2.InnerText.Trim()
                End If
                If node2.Name = RevitAddInConstants.VENDOR_DESCRIPTION_NODE_NAME Then
                    addin.VendorDescription = node2.InnerText.Trim()
                End If
                If node2.Name = RevitAddInConstants.PRODUCT_IMAGE_NAME Then
                    addin.ProductImage = node2.InnerText.Trim()
                End If
                If node2.Name = RevitAddInConstants.PRODUCT_DESCRIPTION_NAME Then
                    addin.ProductDescription = node2.InnerText.Trim()
                End If
                If node2.Name = RevitAddInConstants.PRODUCT_VERSION_NAME Then
                    addin.ProductVersion = node2.InnerText.Trim()
                End If
                If node2.Name = RevitAddInConstants.ALLOW_LOAD_INTO_EXISTING_SESSION Then
                    ' Trimmed and upper-cased, so " true " matches when TRUE_VALUE_STRING is upper
                    ' case; any other text gives False.
                    addin.AllowLoadingIntoExistingSession = node2.InnerText.Trim().ToUpper().CompareTo(RevitAddInConstants.TRUE_VALUE_STRING) = 0
                End If
            Next
        End Sub

        ''' <summary>
        ''' Retrieves the addin xml node properties of Autodesk.RevitAddIns.RevitAddInCommand class defined with XML tag in node
        ''' </summary>
        ''' <param name="addin">Autodesk.RevitAddIns.RevitAddInCommand object where properties are set</param>
        ''' <param name="node">input node to be processed</param>
        Private Sub ReadCommandProperties(ByVal addin As RevitAddInCommand, ByVal node As XmlNode)
            Dim node2 As XmlNode

            'read all params which are common to all addin items
            Me.ReadCommonProperties(addin, node)

            ' A second pass over the same children picks up the command-only elements after the
            ' common ones have been read.
            For Each node2 In node.ChildNodes
                If node2.Name = RevitAddInConstants.TEXT_NODE_NAME AndAlso Not String.IsNullOrEmpty(node2.InnerText) Then
                    addin.Text = node2.InnerText
                End If
                If node2.Name = RevitAddInConstants.DESCRIPTION_NODE_NAME AndAlso Not String.IsNullOrEmpty(node2.InnerText) Then
                    addin.Description = node2.InnerText
                End If
                If node2.Name = RevitAddInConstants.LARGE_IMAGE_NODE_NAME AndAlso Not String.IsNullOrEmpty(node2.InnerText) Then
                    addin.LargeImage = CleanXmlTag(node2.InnerText)
                End If
                If node2.Name = RevitAddInConstants.LONG_DESCRIPTION_NODE_NAME AndAlso Not String.IsNullOrEmpty(node2.InnerText) Then
                    ' InnerXml keeps child markup and escaped characters as they appear in the
                    ' file, e.g. "a &amp; b" stays escaped, whereas the other fields use
                    ' InnerText.
                    addin.LongDescription = node2.InnerXml
                End If
                If node2.Name = RevitAddInConstants.TOOLTIP_IMAGE_NODE_NAME AndAlso Not String.IsNullOrEmpty(node2.InnerText) Then
                    addin.TooltipImage = CleanXmlTag(node2.InnerText)
                End If
                If node2.Name = RevitAddInConstants.AVAILABILITY_CLASS_NAME_NODE_NAME AndAlso Not String.IsNullOrEmpty(node2.InnerText) Then
                    addin.AvailabilityClassName = node2.InnerText.Trim()
                End If

                If node2.Name = RevitAddInConstants.VISIBILITY_MODE_NODE_NAME AndAlso Not String.IsNullOrEmpty(node2.InnerText) Then
                    Try
                        Dim myVisibilityMode As VisibilityMode = CType([Enum].Parse(GetType(VisibilityMode), node2.InnerText), VisibilityMode)
                        ' Values are ORed in, so several visibility mode elements in one entry
                        ' combine into one flag value.
                        addin.VisibilityMode = addin.VisibilityMode Or myVisibilityMode
                    Catch ex As ArgumentException
                        ' An unparsable name ends the whole Load with this exception.
                        Throw New ArgumentException("Invalid visibility mode defined - ignored")
                    End Try
                End If

                If node2.Name = RevitAddInConstants.DISCIPLINE_NODE_NAME AndAlso Not String.IsNullOrEmpty(node2.InnerText) Then
                    Try
                        Dim myDiscipline As Discipline = CType([Enum].Parse(GetType(Discipline), node2.InnerText), Discipline)
                        addin.Discipline = addin.Discipline Or myDiscipline
                    Catch ex As ArgumentException
                        ' As with visibility mode, an unparsable discipline ends the whole Load.
                        Throw New ArgumentException("Invalid discipline defined - ignored")
                    End Try
                End If

                If node2.Name = RevitAddInConstants.LANGUAGE_TYPE_NODE_NAME AndAlso Not String.IsNullOrEmpty(node2.InnerText) Then
                    Try
                        ' An unknown language name does not fail the load. The raw text is kept in
                        ' LanguageTypeString and written back as is.
                        addin.LanguageType = CType([Enum].Parse(GetType(LanguageType), node2.InnerText), LanguageType)
                    Catch ex As ArgumentException
                        'unknown language type, keep it as plain string
                        addin.LanguageTypeString = node2.InnerText
                    End Try
                End If
            Next
        End Sub

        ''' <summary>
        ''' Retrieves the addin xml node properties of Autodesk.RevitAddIns.RevitAddInApplication class defined in node
        ''' </summary>
        ''' <param name="addin">Autodesk.RevitAddIns.RevitAddInApplication object where properties are set</param>
        ''' <param name="node">input node to be processed</param>
        Private Sub ReadApplicationProperties(ByVal addin As RevitAddInApplication, ByVal node As XmlNode)
            Dim nameNode As XmlElement

            'read all params which are common to all addin items
            Me.ReadCommonProperties(addin, node)

            ' get node with the name
            nameNode = node(RevitAddInConstants.NAME_NODE_NAME)
            If nameNode Is Nothing Then
                Exit Sub
            End If
            If Not String.IsNullOrEmpty(nameNode.InnerText) Then
                addin.Name = nameNode.InnerText
            End If
        End Sub

        ''' <summary>
        ''' Retrieves the addin xml node properties of Autodesk.RevitAddIns.RevitAddInDBApplication class defined in node
        ''' </summary>
        ''' <param name="addin">Autodesk.RevitAddIns.RevitAddInDBApplication object where properties are set</param>
        ''' <param name="node">input node to be processed</param>
        Private Sub ReadDBApplicationProperties(ByVal addin As RevitAddInDBApplication, ByVal node As XmlNode)
            Dim nameNode As XmlElement
            Dim node2 As XmlNode

            'read all params which are common to all addin items
            Me.ReadCommonProperties(addin, node)

            ' get node with the name
            nameNode = node(RevitAddInConstants.NAME_NODE_NAME)
            If nameNode IsNot Nothing AndAlso Not String.IsNullOrEmpty(nameNode.InnerText) Then
                addin.Name = nameNode.InnerText
            End If

            For Each node2 In node.ChildNodes
                If (node2.Name = RevitAddInConstants.REVIT_ADD_IN_DB_LOAD_IN_WORKER_NAME) Then
                    ' The text is upper-cased before comparing, so it reads as true only if
                    ' REVIT_ADD_IN_DB_LOAD_IN_WORKER_NAME_TRUE is all upper case. A missing
                    ' element leaves the default of the new object.
                    addin.LoadInRevitWorker = node2.InnerText.Trim().ToUpper().CompareTo(RevitAddInConstants.REVIT_ADD_IN_DB_LOAD_IN_WORKER_NAME_TRUE) = 0
                End If
            Next
        End Sub


        ''' <summary>
        ''' Converts string to WarningType
        ''' </summary>
        ''' <param name="warningTypeString">The WarningType as string.</param>
        ''' <returns>The corresponding warning type</returns>
        Private Function StringToWarningType(ByVal warningTypeString As String) As WarningType
            StringToWarningType = WarningType.NoWarning
            Try
                ' Enum.Parse matches names case-sensitively and also accepts numeric text, e.g.
                ' "3", even for a value with no named member.
                StringToWarningType = CType([Enum].Parse(GetType(WarningType), warningTypeString), WarningType)
                Return StringToWarningType
            Catch ex As ArgumentException
                ' An invalid warning name ends the whole Load with this exception.
                Throw New ArgumentException("Invalid warning type")
            End Try
        End Function

        ''' <summary>
        ''' Checks if the path is valid. If so the full path is returned
        ''' </summary>
        ''' <param name="dllPath">Path to be checked.</param>
        ''' <returns>full path of the file</returns>
        Private Function GetValidFullPath(ByVal dllPath As String) As String
            Dim dllFile As FileInfo = Nothing
            Try
                ' FileInfo checks only the path format; the file does not have to exist.
                dllFile = New FileInfo(dllPath)
            Catch ex As Exception
                Throw New ArgumentException(dllPath & "'" & vbTab & ex.ToString)
            End Try
            Return dllFile.FullName
        End Function

        ''' <summary>
        ''' Return a string for a given manifest element
        ''' </summary>
        ''' <param name="kind">Which kind of element string is requested for.</param>
        ''' <param name="name">Name of the manifest containing element.</param>
        ''' <returns>String containing a user readable name for a manifest containing element</returns>
        Private Function GetErrorMessage(ByVal kind As ManifestErrorKind, ByVal name As String) As String
            Select Case kind
                Case ManifestErrorKind.Manifest
                    Return String.Format("Invalid manifest file {0}, root is not {1}", name, RevitAddInConstants.ROOT_ELEMENT_NAME)
                Case ManifestErrorKind.AddInElement
                    Return String.Format("Invalid manifest file {0}, node {1} is invalid", name, RevitAddInConstants.ADD_IN_ELEMENT_NAME)
                Case ManifestErrorKind.CommandElement
                    Return String.Format("Invalid manifest file {0}, child element {1}, {2} or {3} is invalid", name, RevitAddInConstants.TYPE_ATTRIBUTE_VALUE_RVTADDIN, RevitAddInConstants.TYPE_ATTRIBUTE_VALUE_RVTCMD, RevitAddInConstants.TYPE_ATTRIBUTE_VALUE_RVTDBPLUGIN)
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Helper method to cleanup some rudimentary characters from certain manifest file entries
        ''' </summary>
        ''' <param name="input">String to be cleaned up</param>
        ''' <returns>String</returns>
        Private Function CleanXmlTag(ByVal input As String) As String
            ' Trim removes outer whitespace and Replace removes inner tabs, e.g. " lib<TAB>x.dll "
            ' becomes "libx.dll".
            Return input.Trim().Replace(vbTab, String.Empty)
        End Function

#End Region

    End Class

End Namespace
