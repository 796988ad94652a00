''' <summary>
''' 整列の対象になるフォーム。整列で設定した位置と大きさに戻せます。
''' </summary>
Public Interface ITileForm
    ''' <summary>
    ''' Location and Size together give the bounds the tiling assigns.
    ''' </summary>
    Property Location As Point
    Property Size As Size
    Sub InitializeFirstPositionAndSize()
End Interface
