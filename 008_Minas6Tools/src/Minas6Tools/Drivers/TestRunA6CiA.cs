namespace Minas6Tools.Drivers
{
    /// <summary>
    /// A6通信クラスのテスト運転: the A6 drive takes the same object sequence as TestRunA5CiA
    /// (objects 0x22/0x33/0x2C through IComm), so this is that class under the name the gantry
    /// window uses.
    /// </summary>
    public class TestRunA6CiA : TestRunA5CiA
    {
        public TestRunA6CiA(IComm comm) : base(comm)
        {
        }
    }
}
