' Keeps a most-recently-used file list in two places at once: the base ArrayList holds file paths,
' and the ribbon control holds one AppMenuFileLabel per path, tagged with that path. InsertElement
' adds a path, or moves an existing one, to the newest position. When the cap is reached it first
' evicts the oldest unchecked label, so checked labels act as pins. Each label's click goes
' through LabelClickEventHandler, which moves unchecked labels to the top and raises LabelClicked.
' Init rebuilds the labels from XML in My.Settings.RecentFileList, and Save writes the labels'
' paths and checked states back, so the label controls, not the ArrayList, are what gets
' persisted.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms

Namespace Wellalor.RevitAddin.Tables.Utils


   Public Class MRUArrayList
      Inherits ArrayList

      Public Shared MRUFileName As String
      Public Shared MRUFolderName As String
      Private RibbonControl As Control  ' Ribbon control or panel control covered by ribbon tab

      ''' <summary>
      ''' Cap compared with the ArrayList Count before each insertion; once 10 entries exist, a new
      ''' one is added only if an unchecked label can be evicted.
      ''' </summary>
      Private _maxCount As Int32 = 10

      Private imageChecked As Image
      Private imageUnChecked As Image

      Private imageSelected As Image

      Shared Sub New()

         MRUFileName = PublicConstants.DefaultTblTemplateFile

         MRUFolderName = PublicConstants.DefaultTblTemplateFolder


      End Sub

      Public Sub New(cont As Control, iChecked As Image, iUnchecked As Image)
         imageChecked = iChecked

         imageUnChecked = iUnchecked

         RibbonControl = cont

      End Sub


      ''' <summary>
      ''' When true, every insertion renumbers all label captions through InitUnlazy.
      ''' </summary>
      Private _appendFromTop As Boolean = True

      Private _showDescription As Boolean

      Public Event LabelClicked As EventHandler

      ''' <summary>
      ''' Scans children from last to first and returns the index just after the last file label, or
      ''' 0 when there is none; labels at indices 2, 3 and 4 give 5.
      ''' </summary>
      Private Function GetNextLabelInsertPoint() As Int32
         Dim i As Integer = 0
         For i = (RibbonControl.Controls.Count - 1) To 0 Step -1
            If (TypeOf (RibbonControl.Controls(i)) Is DevExpress.XtraBars.Ribbon.AppMenuFileLabel) Then
               Return i + 1
            End If
         Next i
         Return 0
      End Function

      Public Sub InsertElement(filename As String)

         InsertElement(New RecentFileItem(filename, False))
      End Sub

      Public Sub InsertElement(value As RecentFileItem)
         Dim sVal As String = value.Filename
         Dim bInsert As Boolean
         Dim fileLabel As DevExpress.XtraBars.Ribbon.AppMenuFileLabel
         Dim newFileLabel As DevExpress.XtraBars.Ribbon.AppMenuFileLabel
         Dim InsertionPoint As Integer

         ' Look if label is already in the list
         For Each af As Control In RibbonControl.Controls
            fileLabel = TryCast(af, DevExpress.XtraBars.Ribbon.AppMenuFileLabel)
            If fileLabel IsNot Nothing Then
               ' if label is found, we will remove it from internal list and then insert at the top
               If fileLabel.Tag.Equals(value.Filename) Then
                  ' The pin state of the existing label carries over, so moving a pinned file to
                  ' the top keeps it pinned.
                  value.Checked = fileLabel.Checked

                  ' Remove old value from internal array
                  MyBase.Remove(sVal)

                  'Remove from list event
                  RemoveHandler fileLabel.LabelClick, AddressOf LabelClickEventHandler

                  ' Disposing the label also takes it out of RibbonControl.Controls, the
                  ' collection being enumerated, so the loop has to end right after.
                  fileLabel.Dispose()
                  Exit For ' break out of the for loop
               End If
            End If
         Next

         bInsert = True
         ' Count is taken after any duplicate was removed, so re-inserting a path already in a
         ' full list of 10 drops to 9 and evicts nothing.
         If Count >= _maxCount Then
            bInsert = RemoveLastElement()
         End If
         ' When every label is checked nothing can be evicted, and the new path is dropped without
         ' notice.
         If Not bInsert Then
            Return
         End If

         ' The ArrayList stays newest-first.
         Insert(0, sVal)

         newFileLabel = New DevExpress.XtraBars.Ribbon.AppMenuFileLabel
         InsertionPoint = GetNextLabelInsertPoint()
         RibbonControl.Controls.Add(newFileLabel)
         ' Placing the new label after all existing file labels, together with DockStyle.Top,
         ' shows it above them, since WinForms docks children from the highest index downward.
         RibbonControl.Controls.SetChildIndex(newFileLabel, InsertionPoint)

         ' Tag holds the full path; duplicate lookup, eviction, GetLabelChecked and Save all find
         ' or read labels by this Tag.
         newFileLabel.Tag = sVal
         newFileLabel.ToolTip = sVal
         newFileLabel.Text = Path.GetFileNameWithoutExtension(sVal)
         If _showDescription Then
            newFileLabel.Description = sVal
         End If
         newFileLabel.Glyph = imageSelected

         newFileLabel.Checked = value.Checked
         newFileLabel.AutoHeight = True
         newFileLabel.Dock = DockStyle.Top
         newFileLabel.Image = imageUnChecked
         newFileLabel.SelectedImage = imageChecked

         AddHandler newFileLabel.LabelClick, AddressOf LabelClickEventHandler
         If _appendFromTop Then
            ' Unlazy
            InitUnlazy()
         End If


      End Sub

      ''' <summary>
      ''' An unchecked label is recreated at the top by InsertElement, while a checked one stays
      ''' where it is; listeners receive the path string as sender, not the label.
      ''' </summary>
      Private Sub LabelClickEventHandler(a As Object, c As EventArgs)
         ' default behavior
         Dim af As DevExpress.XtraBars.Ribbon.AppMenuFileLabel = CType(a, DevExpress.XtraBars.Ribbon.AppMenuFileLabel)
         If Not af.Checked Then
            InsertElement(New RecentFileItem(af.Tag.ToString(), af.Checked))
         End If
         RaiseEvent LabelClicked(af.Tag.ToString, c)


      End Sub


      ''' <summary>
      ''' Walks children from index 0 upward, so the first unchecked file label found is the oldest.
      ''' Returns False when every label is checked.
      ''' </summary>
      Public Function RemoveLastElement() As Boolean
         Dim slabel As DevExpress.XtraBars.Ribbon.AppMenuFileLabel
         Dim i = 0
         For i = 0 To RibbonControl.Controls.Count - 1
            slabel = TryCast(RibbonControl.Controls(i), DevExpress.XtraBars.Ribbon.AppMenuFileLabel)
            If (slabel IsNot Nothing) Then
               ' Dont delete the label if the label has been checked
               If Not slabel.Checked Then
                  MyBase.Remove(slabel.Tag)
                  RemoveHandler slabel.LabelClick, AddressOf LabelClickEventHandler
                  slabel.Dispose()
                  Return True
               End If
            End If

         Next
         Return False
      End Function


      ''' <summary>
      '''     Initializes the unlazy.
      ''' </summary>
      ''' <remarks></remarks>
      Private Sub InitUnlazy()
         ' Counts only file labels but subtracts from the total child count, so 5 children holding
         ' 3 labels get the numbers 5, 4 and 3 from top of the collection down.
         Dim t As Int32 = 0
         For Each ctl As Control In RibbonControl.Controls
            Dim label As DevExpress.XtraBars.Ribbon.AppMenuFileLabel
            label = TryCast(ctl, DevExpress.XtraBars.Ribbon.AppMenuFileLabel)
            If label IsNot Nothing Then
               label.Caption = [String].Format(My.Resources.String1, RibbonControl.Controls.Count - t)
               t = t + 1
            End If
         Next
      End Sub

      ''' <summary>
      ''' Returns False when no label carries the given path.
      ''' </summary>
      Public Function GetLabelChecked(name As String) As Boolean
         Dim bResult As Boolean
         Dim af2 As DevExpress.XtraBars.Ribbon.AppMenuFileLabel = Nothing
         For Each af As Control In RibbonControl.Controls
            af2 = TryCast(af, DevExpress.XtraBars.Ribbon.AppMenuFileLabel)
            If af2 IsNot Nothing AndAlso af2.Tag.Equals(name) Then
               bResult = af2.Checked
               Exit For
            End If
         Next

         Return bResult
      End Function


      ''' <summary>
      ''' Save stores labels oldest first, so replaying them through InsertElement puts the last one
      ''' on top again and restores the saved order; more than 10 stored entries are cut by
      ''' eviction.
      ''' </summary>
      Public Sub Init()
         ' clear and then insert the mru elements
         If String.IsNullOrEmpty(My.Settings.RecentFileList) Then
            ' empty
            Return
         End If

         Try
            Dim fileItems As List(Of RecentFileItem)

            fileItems = XMLSerializationHelper.DeserializeFromString(Of List(Of RecentFileItem))(My.Settings.RecentFileList)
            RibbonControl.SuspendLayout()

            For Each fi As RecentFileItem In fileItems
               InsertElement(fi)

            Next
            RibbonControl.ResumeLayout()

         Catch ex As Exception
            ' Any failure, whether in parsing or during insertion, surfaces as
            ' InvalidDataException with the original as inner exception.
            Throw New InvalidDataException(PublicConstants.CommonException, ex)

         End Try

      End Sub

      Public Sub Save()
         Dim item As RecentFileItem
         Dim af2 As DevExpress.XtraBars.Ribbon.AppMenuFileLabel
         Dim sMRU As String

         Try
            Dim sList As New List(Of RecentFileItem)

            For Each af As Control In RibbonControl.Controls
               af2 = TryCast(af, DevExpress.XtraBars.Ribbon.AppMenuFileLabel)
               If af2 IsNot Nothing Then
                  ' Entries are written in control order, oldest first, which Init relies on.
                  item = New RecentFileItem(CStr(af2.Tag), af2.Checked)
                  sList.Add(item)
               End If
            Next

            sMRU = XMLSerializationHelper.SerializeToString(sList)

            My.Settings.RecentFileList = sMRU
            My.Settings.Save()
         Catch ex As Exception
            Throw New InvalidDataException(PublicConstants.CommonException, ex)
         End Try


      End Sub

   End Class

   ''' <summary>
   ''' Carries a label's path and checked state; the widening conversion lets it be used directly
   ''' where a String path is expected.
   ''' </summary>
   Public Class AppMenuFileLabelClickEventArgs
      Inherits EventArgs

      Public Sub New(checked As Boolean, tag As String)
         Me.Checked = checked
         Me.Tag = tag
      End Sub


      Public ReadOnly Property Tag As String

      Public ReadOnly Property Checked As Boolean

      Public Shared Widening Operator CType(item As AppMenuFileLabelClickEventArgs) As String
         Return item.Tag

      End Operator

      Public Overrides Function ToString() As String
         Return Tag
      End Function
   End Class

   ''' <summary>
   ''' One entry of the recent files list as kept in My.Settings.RecentFileList; Checked is its pin.
   ''' </summary>
   Public Class RecentFileItem
      Public Property Filename As String
      Public Property Checked As Boolean

      ''' <summary>
      ''' XML deserialization of List(Of RecentFileItem) in Init needs this public parameterless
      ''' constructor.
      ''' </summary>
      Public Sub New()
      End Sub

      Public Sub New(filename As String, checked As Boolean)
         Me.Filename = filename
         Me.Checked = checked
      End Sub
   End Class
End Namespace
