' The library keeps its project and paths in shared fields: its tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
