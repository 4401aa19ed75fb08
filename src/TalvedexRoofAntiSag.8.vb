Imports ASBaseLibrary

Partial Public Class TalvedexRoofAntiSag
    Inherits RoofAntiSagBase1

End Class
