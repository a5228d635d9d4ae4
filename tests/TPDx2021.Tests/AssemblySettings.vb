' The plug-in keeps its document, model and launch client in module-level globals and shows modal dialogs:
' its tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
