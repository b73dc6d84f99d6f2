/*
 * Declares an error-message kind enum with Other at 255, and a four-outcome result enum numbered 0
 * to 3.
 */
namespace Gantry.Utilities {

    public enum ErrorMsgType {
        None = 0,

        InterAxisTorqueDiffLimit = 1,

        Other = 255
    }

    public enum DifferenceInObjectsAndParametersResult {
        Continuation = 0,
        Failure,
        Interruption,
        Exchange
    }
}
