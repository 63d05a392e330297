' Mono's Windows Forms is not safe for parallel test runs.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
