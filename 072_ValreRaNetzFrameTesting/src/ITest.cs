/*
 * Runnable test contract that raises Tested to report its outcome.
 */
namespace ValreRa.NetzFrame.Testing
{
    public interface ITest
    {
        event TestedEventHandler Tested;

        void Test();
    }
}
