' Fills a grid with the bodies that fail the SolidWorks geometry check, one row per faulty body,
' showing a name and a fault count. Start clears the grid and dispatches on the document type. A
' part goes straight to ProcessBodiesArray. An assembly is walked recursively from its root
' component through ProcessComponent. The fields name_comp and ProcessedComponents carry state
' between these calls: name_comp must be set before each ProcessBodiesArray call, and
' ProcessedComponents exists only while ProcessAssembly runs.
Imports System.Windows.Forms
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SybeTia.CCLib.Helpers

Public Class UserControlCheckAssembly
    ''' <summary>
    ''' Keys of the components already visited in the current ProcessAssembly run, mapped to their
    ''' Name2. The field is Nothing outside that run.
    ''' </summary>
    Dim ProcessedComponents As Dictionary(Of String, String)
    ''' <summary>
    ''' ProcessBodiesArray labels each row with this value. ProcessPart sets it to the document title.
    ''' </summary>
    Dim name_comp As String

    Dim retval As Boolean

    Dim count As Long

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub FormCheckAssembly_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        FileName.HeaderText = LocalesManager.CurrentLocale.SECTIONS.TOOLS.CheckAssembly.FILES_LIST_FILENAME_COLUMN_TITLE
        nfaults.HeaderText = LocalesManager.CurrentLocale.SECTIONS.TOOLS.CheckAssembly.FILES_LIST_NFAULTS_COLUMN_TITLE
    End Sub


    Public Sub Start(swApp As SldWorks, swModel As ModelDoc2)

        ' The document argument is replaced by the application's active document, so the results
        ' always reflect what is open in SolidWorks.
        swModel = swApp.ActiveDoc
        Call dgvFiles.Rows.Clear()


        If Not (swModel Is Nothing) Then
            Select Case swModel.GetType()
                Case CType(swDocumentTypes_e.swDocPART, Integer)
                    Call ProcessPart(swApp, swModel)

                Case CType(swDocumentTypes_e.swDocASSEMBLY, Integer)
                    Call ProcessAssembly(swApp, swModel)
            End Select
        End If


    End Sub

    Private Sub buttonStart_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    '''--------------------------------------------------------------------
    ''' <summary> Processes the assembly. </summary>
    '''-------------------------------------------------------------------- 
    Public Sub ProcessAssembly(swApp As SldWorks, swModel As ModelDoc2)
        ProcessedComponents = New Dictionary(Of String, String)()
        Dim vRootComponent As Component2

        ' GetRootComponent3(False) gives the top component of the active configuration, so only
        ' that configuration's tree is walked.
        vRootComponent = CType(swModel.GetActiveConfiguration, SolidWorks.Interop.sldworks.Configuration).GetRootComponent3(False)
        ProcessComponent(swApp, swModel, vRootComponent)
        ProcessedComponents = Nothing
    End Sub

    '''--------------------------------------------------------------------
    ''' <summary> Processes the part. </summary>
    '''--------------------------------------------------------------------
    Public Sub ProcessPart(swApp As SldWorks, swModel As ModelDoc2)
        Dim vBodyArr As Object
        name_comp = swModel.GetTitle()
        ' Passing True asks for visible bodies only, so hidden bodies in the part are not checked.
        vBodyArr = CType(swModel, PartDoc).GetBodies2(CType(swBodyType_e.swAllBodies, Integer), True)
        If Not (vBodyArr Is Nothing) Then ProcessBodiesArray(swApp, swModel, vBodyArr)
    End Sub

    '''--------------------------------------------------------------------
    ''' <summary> Processes the component. </summary>
    '''--------------------------------------------------------------------
    Public Sub ProcessComponent(swApp As SldWorks, swModel As ModelDoc2, comp As Component2)
        Dim vName As String
        Dim vKey As String
        Dim vBodyArr As Object
        Dim vChild As Component2
        Dim vCompArr As Object
        Dim i As Integer


        vName = comp.GetPathName
        'Unique key per component (BOMtables get the same key)
        vKey = comp.ReferencedConfiguration & "@" & vName

        ' A key seen before skips the component together with its whole subtree. For example, a
        ' bolt used ten times in configuration Default is checked once, but the same bolt in a
        ' second configuration is checked again.
        If Not ProcessedComponents.ContainsKey(vKey) Then
            name_comp = comp.Name
            ProcessedComponents.Add(vKey, comp.Name2)

            Dim vBodiesInfo As Object = Nothing
            vBodyArr = comp.GetBodies3(CType(swBodyType_e.swAllBodies, Integer), vBodiesInfo)
            If Not (vBodyArr Is Nothing) Then ProcessBodiesArray(swApp, swModel, vBodyArr)
            ' Children are visited depth-first after the component's own bodies, so each parent's
            ' rows come before its children's rows.
            vCompArr = comp.GetChildren()
            If Not (vCompArr Is Nothing) Then
                For i = 0 To UBound(vCompArr)
                    vChild = vCompArr(i)
                    ProcessComponent(swApp, swModel, vChild)
                Next
            End If

        End If

    End Sub

    Public Sub ProcessBodiesArray(swApp As SldWorks, swModel As ModelDoc2, vBodyArr As Object)
        Dim bodyObj As Body2
        Dim countfaults As Integer
        Dim i%

        For i = 0 To UBound(vBodyArr)
            bodyObj = vBodyArr(i)

            ' Only a non-zero fault count adds a row. For example, 3 faults add the row
            ' (name_comp, "3"), and a component with two faulty bodies gets two rows with the same
            ' name.
            If (bodyObj.Check3.Count <> 0) Then

                countfaults = bodyObj.Check3.Count
                dgvFiles.Rows.Add(name_comp, countfaults.ToString)
                count = count + 1

            End If
        Next i
    End Sub


    Private Sub dgvFiles_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFiles.CellContentClick

    End Sub
End Class
