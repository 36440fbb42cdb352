// Windows Forms on Mono starts its X11 driver once per process; the tests create charts and controls one
// after another.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]
