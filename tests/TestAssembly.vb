' The engine keeps its state in module fields and one database: tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
