' The tests make forms and measure text; under Mono, GDI+ (pango) is not safe to use from two
' threads at once and crashes the runner, so the test classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
