// Razorpay checkout stand-in (stubs/PaymentGateways): new Razorpay(options).open() pays the order at the
// stand-in, which declines it unless a test set it paid; only then does the buyer go to callback_url.
(function () {
  var gateway = '%GATEWAY%';
  window.Razorpay = function (options) {
    this.open = function () {
      fetch(gateway + '/v1/orders/' + encodeURIComponent(options.order_id) + '/pay', { method: 'POST' })
        .then(function (r) { return r.json().then(function (j) { if (!r.ok) { throw new Error(j.description); } return j; }); })
        .then(function (order) {
          window.location = options.callback_url + (options.callback_url.indexOf('?') < 0 ? '?' : '&') +
            'razorpay_payment_id=' + encodeURIComponent(order.id) + '&razorpay_order_id=' + encodeURIComponent(order.id);
        }).catch(function (err) { window.alert(err.message); });
    };
  };
})();
