/*
 * Nine members take 0 to 8; the last is set to -1.
 */
using System.CodeDom;
namespace DORVOLIO;
public enum 商品状态
{
	正常,
	预定,
	停产,
	断货,
	状态,
	特价,
	促销,
	热卖,
	新品,
	/// <summary>
	/// At -1, default(商品状态) is the first member (0), not this one.
	/// </summary>
	未设置 = -1
}
