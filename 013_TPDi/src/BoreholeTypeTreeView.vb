' Tree view for borehole types; every behaviour is inherited from TreeViewAdv.
Imports EDSL.Controls.Tree

Friend Class BoreholeTypeTreeView
    Inherits TreeViewAdv


End Class
