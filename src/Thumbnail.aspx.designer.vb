Option Strict On
Option Explicit On

Partial Public Class Thumbnail

    '''<summary>
    '''ThumbnailSet1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ThumbnailSet1 As Global.CricketForum.ThumbnailSet
End Class
