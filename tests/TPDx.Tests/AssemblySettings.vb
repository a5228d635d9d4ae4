' The plug-in keeps its document, project and object space in module-level globals and shows modal dialogs:
' its tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
