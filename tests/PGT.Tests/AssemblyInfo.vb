' The forms share the test host's one UI, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
