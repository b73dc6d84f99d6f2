/*
 * An ExpressionVisitor that rebuilds an expression tree with each use of one ParameterExpression
 * swapped for another, so bodies written against different parameters can share one parameter.
 */
using System.Linq.Expressions;

namespace SampleProject.Utility
{
    /// <summary>
    /// 式の中の引数を別の引数に置き換える（複数の条件式を1つの引数でつなぐため）
    /// </summary>
    public class ParameterReplaceVisitor : ExpressionVisitor
    {
        private readonly ParameterExpression from;
        private readonly ParameterExpression to;

        public ParameterReplaceVisitor(ParameterExpression from, ParameterExpression to)
        {
            this.from = from;
            this.to = to;
        }

        protected override Expression VisitParameter(ParameterExpression node)
        {
            // Matching is by reference, so a different parameter with the same name and type is
            // left unchanged.
            return node == this.from ? this.to : base.VisitParameter(node);
        }
    }
}
