/*
 * Plays a storyboard taken from the application's resources on a UI element. Do maps each
 * AnimationTypes value to a resource key, clones the storyboard it finds and hands it to
 * DoAnimation. DoAnimation attaches the optional completion handler, targets the element, starts
 * the storyboard and returns it so the caller can control it. DoMovement does the same for the
 * three slide-related types after overwriting the first child animation's From with a given value,
 * and passes every other type on to Do. A type without a case, None included, is logged and yields
 * null.
 */
using System;
using System.Windows;
using System.Windows.Media.Animation;

using SolriroCommon.Logs;

namespace SolveRex.Utilities.Helpers
{
    public static class AnimationHelper
    {

        /// <summary>
        /// FindResource throws when the key is absent from the application resources, and the cast
        /// throws when the resource is not a Storyboard; neither exception is caught here.
        /// </summary>
        public static Storyboard Do(UIElement target, EventHandler onAnimationCompleted, AnimationTypes type)
        {
            switch (type)
            {
                // Each key is the enum name plus "Animation", except for the two ResetFor members,
                // whose names already end that way and are used unchanged. Adding an enum member
                // needs both a case here and a resource with the matching key.
                case AnimationTypes.FadeIn:
                    // Cloning gives each call its own storyboard, so the Completed handler, target
                    // and From set later stay off the shared resource, and repeated calls do not
                    // pile handlers onto it.
                    return DoAnimation(target, onAnimationCompleted
                        , ((Storyboard)Application.Current.FindResource("FadeInAnimation")).Clone()
                        );
                case AnimationTypes.FadeOut:
                    return DoAnimation(target, onAnimationCompleted
                        , ((Storyboard)Application.Current.FindResource("FadeOutAnimation")).Clone()
                        );
                case AnimationTypes.FadeInOut:
                    return DoAnimation(target, onAnimationCompleted
                        , ((Storyboard)Application.Current.FindResource("FadeInOutAnimation")).Clone()
                        );
                case AnimationTypes.SplitIn:
                    return DoAnimation(target, onAnimationCompleted
                        , ((Storyboard)Application.Current.FindResource("SplitInAnimation")).Clone()
                        );
                case AnimationTypes.SplitOut:
                    return DoAnimation(target, onAnimationCompleted
                        , ((Storyboard)Application.Current.FindResource("SplitOutAnimation")).Clone()
                        );
                case AnimationTypes.YAxisRotate:
                    return DoAnimation(target, onAnimationCompleted
                        , ((Storyboard)Application.Current.FindResource("YAxisRotateAnimation")).Clone()
                        );
                case AnimationTypes.FadeInSizeStay:
                    return DoAnimation(target, onAnimationCompleted
                        , ((Storyboard)Application.Current.FindResource("FadeInSizeStayAnimation")).Clone()
                        );
                case AnimationTypes.FadeOutSizeStay:
                    return DoAnimation(target, onAnimationCompleted
                        , ((Storyboard)Application.Current.FindResource("FadeOutSizeStayAnimation")).Clone()
                        );
                case AnimationTypes.ResetForFadeInAnimation:
                    return DoAnimation(target, onAnimationCompleted
                        , ((Storyboard)Application.Current.FindResource("ResetForFadeInAnimation")).Clone()
                        );
                case AnimationTypes.SlideIn:
                    return DoAnimation(target, onAnimationCompleted
                        , ((Storyboard)Application.Current.FindResource("SlideInAnimation")).Clone()
                        );
                case AnimationTypes.SlideOut:
                    return DoAnimation(target, onAnimationCompleted
                        , ((Storyboard)Application.Current.FindResource("SlideOutAnimation")).Clone()
                        );
                case AnimationTypes.ResetForSlideOutAnimation:
                    return DoAnimation(target, onAnimationCompleted
                        , ((Storyboard)Application.Current.FindResource("ResetForSlideOutAnimation")).Clone()
                        );
                // None also ends up here, so callers of Do and DoMovement must allow for a null
                // result.
                default:
                    SolriroLog.Print(LogLevels.VERBOSE,LogTypes.GENERAL, "未実装のアニメーションが指定されました。");
                    return null;
            }
        }

        /// <summary>
        /// move becomes the From of the first child only. Children[0] throws when the storyboard
        /// has no children, and a first child that is not a DoubleAnimation is started unchanged.
        /// </summary>
        public static Storyboard DoMovement(UIElement target, EventHandler onAnimationCompleted, AnimationTypes type,double move)
        {
            Storyboard storyboard;

            switch (type)
            {
                case AnimationTypes.SlideIn:
                    storyboard = ((Storyboard)Application.Current.FindResource("SlideInAnimation")).Clone();
                    if (storyboard.Children[0] is DoubleAnimation)
                    {
                        ((DoubleAnimation)storyboard.Children[0]).From = move;
                    }
                    return DoAnimation(target, onAnimationCompleted, storyboard);
                case AnimationTypes.SlideOut:
                    storyboard = ((Storyboard)Application.Current.FindResource("SlideOutAnimation")).Clone();
                    if (storyboard.Children[0] is DoubleAnimation)
                    {
                        ((DoubleAnimation)storyboard.Children[0]).From = move;
                    }
                    return DoAnimation(target, onAnimationCompleted, storyboard);
                case AnimationTypes.ResetForSlideOutAnimation:
                    storyboard = ((Storyboard)Application.Current.FindResource("ResetForSlideOutAnimation")).Clone();
                    if (storyboard.Children[0] is DoubleAnimation)
                    {
                        ((DoubleAnimation)storyboard.Children[0]).From = move;
                    }
                    return DoAnimation(target, onAnimationCompleted, storyboard);
                default:
                    // For every other type move is ignored, and the storyboard is exactly what Do
                    // would play.
                    return Do(target, onAnimationCompleted, type);
            }
        }

        private static Storyboard DoAnimation(UIElement target, EventHandler onAnimationCompleted, Storyboard storyboard)
        {
            if (onAnimationCompleted != null)
            {
                // The handler is attached to the clone before Begin, so it fires for this run
                // only, once the whole storyboard completes.
                storyboard.Completed += onAnimationCompleted;
            }

            // Child timelines that set no target of their own animate the element given here.
            Storyboard.SetTarget(storyboard, target);
            storyboard.Begin();
            return storyboard;
        }

        public enum AnimationTypes
        {
            /// <summary>
            /// None has no storyboard; both Do and DoMovement log and return null for it.
            /// </summary>
            None, FadeIn, FadeOut, FadeInOut //動的アニメーション
            , SplitIn, SplitOut  //画面分割
            , YAxisRotate//画面回転
            ,FadeInSizeStay, FadeOutSizeStay //FadeIn,OutでSizeを変更しない
            ,ResetForFadeInAnimation // FadeInAnimation前のOpacity変更用(即時)
            , SlideIn, SlideOut //Width=moveでスライド
            ,ResetForSlideOutAnimation, //FadeOutAnimation前のWidth,Opacity,Visibility変更用(即時) 
        }

    }

}
