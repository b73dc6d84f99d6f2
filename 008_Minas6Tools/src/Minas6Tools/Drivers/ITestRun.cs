/*
 * Groups the test-run operations on one drive. The Set...Params methods take speeds, limits and
 * homing settings apart from the Move and MoveOrigin calls that act, and each reports success as a
 * bool.
 */
using System.Threading.Tasks;

namespace Minas6Tools.Drivers
{
    /// <summary>
    /// テスト運転インターフェース: servo on/off, positioning, homing and jog on one drive
    /// (TestRunA5CiA, TestRunA6CiA, TestRunMock).
    /// </summary>
    public interface ITestRun
    {
        /// <summary>
        /// Position is nullable, so callers must handle null.
        /// </summary>
        int? Position { get; }
        bool ServoOn();
        bool ServoOff();
        bool SetMoveParams(uint speed, uint acceleration, uint deceleration, PositioningOption positioningOption);
        bool Move(int delta);
        bool MoveDone();
        bool MoveStop();
        bool SetMoveOriginParams(sbyte originMethod, ushort torqueLimit, ushort recogTime, uint homingDetectionVelocity,
                                 int homeOffset, uint highSpeed, uint lowSpeed, uint acceleration);
        bool MoveOrigin();
        bool SetCurrentPositionAsHoming(int homeOffset);
        bool SetJogMoveParams(uint acceleration, uint deceleration);
        /// <summary>
        /// This is the only asynchronous member besides none; callers await it.
        /// </summary>
        Task<bool> MagneticPolePosEstPreOperation();
    }
}
