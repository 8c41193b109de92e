/*
 * Holds three nested enums whose members are numbered 0 to 5; the first and third have identical
 * member lists.
 */
using System.CodeDom;

namespace DORVOLIO;

public static class EnumsWMS
{
	public enum EnumsProductionRecord
	{
		无授权,
		生产部,
		订单,
		销售部,
		审核,
		超级用户
	}

	public enum EnumsSalesRecord
	{
		无授权,
		单据,
		佣金,
		支票,
		审核,
		超级用户
	}

	public enum EnumsFeePaymentRecord
	{
		无授权,
		生产部,
		订单,
		销售部,
		审核,
		超级用户
	}
}
