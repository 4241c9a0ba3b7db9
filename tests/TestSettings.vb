' A modal dialog disables every other open form on Mono, and the host's categories are shared by the
' whole process: test classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
