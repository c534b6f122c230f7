''' <summary>
''' The owner handed to frmPool.LoadFormObj.
''' </summary>
Public Interface IfrmPool
End Interface
