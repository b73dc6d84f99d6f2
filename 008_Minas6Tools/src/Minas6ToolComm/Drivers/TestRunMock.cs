/*
 * Simulates ITestRun motion on top of a MockComm. ServoOn and ServoOff set the comm's IsServoOn
 * flag, and ServoOff and Move write to MockComm.SetObject to rewind or advance its torque table.
 * MoveOrigin, allowed only while servo is on, starts a background countdown of Position from 100
 * to 0. The isRunning flag is shared between that countdown and MoveDone and MoveStop.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Minas6Tools.Drivers;

namespace Minas6ToolComm.Drivers
{
    public class TestRunMock : ITestRun
    {
        private MockComm comm;

        private bool isRunning;

        /// <summary>
        /// ポジション
        /// </summary>
        public int? Position { get; set; } = 0;

        private GantryParameters gantryParameters = new GantryParameters();

        public TestRunMock(IComm comm)
        {
            // The cast throws InvalidCastException for any IComm other than MockComm; a null comm
            // passes the cast and fails later, on first use.
            this.comm = (MockComm)comm;

            var start = 0;
            var step = 10;
            var count = 100;
            var values = new List<int>();
            for (var i = 0; i < count; i++)
            {
                values.Add(i);
            }

            gantryParameters.StartPosition = start;
            gantryParameters.Step = step;
            gantryParameters.Count = count;
            gantryParameters.Values = new List<int>(values);
        }

        /// <summary>
        /// サーボオンする
        /// </summary>
        /// <returns></returns>
        public bool ServoOn()
        {
            comm.IsServoOn = true;
            return true;
        }

        /// <summary>
        /// サーボオフする
        /// </summary>
        /// <returns></returns>
        public bool ServoOff()
        {
            // Writing 0 rewinds MockComm's torque index, so the next torque read starts again at
            // 25.1.
            comm.SetObject(0, 0, 0);
            comm.IsServoOn = false;
            return true;
        }

        /// <summary>
        /// 移動指令を実行するパラメータを設定する
        /// </summary>
        /// <param name="speed"></param>
        /// <param name="acceleration"></param>
        /// <param name="deceleration"></param>
        /// <param name="positioningOption"></param>
        /// <returns></returns>
        public bool SetMoveParams(uint speed, uint acceleration, uint deceleration, PositioningOption positioningOption)
        {
            return true;
        }

        public bool Move(int delta)
        {
            // delta is ignored; each call advances the torque table one entry and then blocks the
            // calling thread for 100 ms.
            comm.SetObject(0, 0, 1);

            System.Threading.Thread.Sleep(100);

            return true;
        }

        /// <summary>
        /// 移動指令が完了したかを取得する
        /// </summary>
        /// <returns></returns>
        public bool MoveDone()
        {
            // Only the homing countdown sets isRunning, so after Move this is true right away.
            return !isRunning;
        }

        public bool MoveStop()
        {
            // The countdown loop sees the cleared flag on its next pass and exits, leaving
            // Position at the value it had reached.
            isRunning = false;

            return true;
        }

        /// <summary>
        /// 原点位置に移動するパラメータを設定する
        /// </summary>
        /// <param name="originMethod"></param>
        /// <param name="torqueLimit"></param>
        /// <param name="recogTime"></param>
        /// <param name="homingDetectionVelocity"></param>
        /// <param name="homeOffset"></param>
        /// <param name="highSpeed"></param>
        /// <param name="lowSpeed"></param>
        /// <param name="acceleration"></param>
        /// <returns></returns>
        public bool SetMoveOriginParams(
                    sbyte originMethod,
                    ushort torqueLimit,
                    ushort recogTime,
                    uint homingDetectionVelocity,
                    int homeOffset,
                    uint highSpeed,
                    uint lowSpeed,
                    uint acceleration
                )
        {
            return true;
        }

        /// <summary>
        /// 原点位置に移動する
        /// </summary>
        /// <returns></returns>
        public bool MoveOrigin()
        {
            // Without servo on, homing is refused and Position is not touched.
            if (comm.IsServoOn == false)
            {
                return false;
            }

            // MoveOriginMock returns at its first await, so this returns true at once; callers
            // poll MoveDone or Position to see the countdown end.
            MoveOriginMock();

            return true;
        }

        /// <summary>
        /// 現在の位置を指定した原点オフセット位置に
        /// メカ原点として直接セットする
        /// </summary>
        /// <param name="homeOffset"></param>
        /// <returns></returns>
        public bool SetCurrentPositionAsHoming(int homeOffset)
        {
            return true;
        }

        /// <summary>
        /// ジョグ指令を実行するパラメータを設定する
        /// </summary>
        /// <param name="acceleration"></param>
        /// <param name="deceleration"></param>
        /// <returns></returns>
        public bool SetJogMoveParams(uint acceleration, uint deceleration)
        {
            // Unlike the other setup methods, this one always reports failure.
            return false;
        }

        public Task<bool> MagneticPolePosEstPreOperation()
        {
            return Task.FromResult(true);
        }

        /// <summary>
        /// async void: the caller gets no task to await, and completion can be seen only through
        /// isRunning and Position.
        /// </summary>
        private async void MoveOriginMock()
        {
            isRunning = true;

            // Set before the worker starts, so Position reads 100 as soon as MoveOrigin returns.
            Position = 100;

            await Task.Run(() =>
            {
                while (isRunning)
                {
                    // The first step happens at once, then one every 100 ms: 100 steps, about 10
                    // seconds, to reach 0.
                    Position--;

                    if (Position <= 0)
                    {
                        // Clearing the flag here makes MoveDone report true once Position reaches
                        // 0.
                        isRunning = false;
                        break;
                    }

                    System.Threading.Thread.Sleep(100);
                }
            });
        }
    }
}
