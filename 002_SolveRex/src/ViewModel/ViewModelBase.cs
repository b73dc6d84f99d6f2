/*
 * Implements property-change notification, naming the property by caller name, by member
 * expression, or with an empty name for all properties. SetProperty stores a value and notifies
 * only when it actually changes.
 */
using System;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;

namespace SolveRex.ViewModel
{
    /// <summary>
    /// ViewModelの基底クラス（INotifyPropertyChangedの実装）
    /// </summary>
    public class ViewModelBase : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// 名前を指定して変更を通知します
        /// </summary>
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            this.PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        /// <summary>
        /// 式 (() => this.X) で指定したメンバーの変更を通知します
        /// </summary>
        protected virtual void OnPropertyChanged<T>(Expression<Func<T>> propertyExpression)
        {
            this.OnPropertyChanged(GetMemberName(propertyExpression));
        }

        /// <summary>
        /// 全プロパティの変更を通知します（空のプロパティ名）
        /// </summary>
        public void RaiseAllPropertyChanged()
        {
            this.OnPropertyChanged(string.Empty);
        }

        /// <summary>
        /// 値が変わったときだけ設定して変更を通知します
        /// </summary>
        protected bool SetProperty<T>(ref T field, T value, [CallerMemberName] string propertyName = null)
        {
            // Uses object.Equals, so two nulls count as equal and nothing is raised; the return
            // value tells callers whether anything changed.
            if (Equals(field, value))
            {
                return false;
            }

            field = value;
            this.OnPropertyChanged(propertyName);
            return true;
        }

        /// <summary>
        /// 式からメンバー名を取り出します
        /// </summary>
        public static string GetMemberName<T>(Expression<Func<T>> expression)
        {
            Expression body = expression.Body;
            // A conversion around the member, such as a cast or boxing when T differs from the
            // property type, is unwrapped first.
            if (body is UnaryExpression unary)
            {
                body = unary.Operand;
            }

            // e.g. () => this.SelectedAxisIndex yields "SelectedAxisIndex"; anything other than a
            // member access, such as a method call, throws.
            if (body is MemberExpression member)
            {
                return member.Member.Name;
            }

            throw new ArgumentException("The expression is not a member access.", nameof(expression));
        }
    }
}
