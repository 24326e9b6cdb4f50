// PayPal express-checkout stand-in (stubs/PaymentGateways): paypal.Button.render draws a "Pay" button; the
// payment is created at the stand-in and executed there, which declines it unless a test set it paid.
(function () {
  var gateway = '%GATEWAY%';
  function post(path, body) {
    return fetch(gateway + path, { method: 'POST', headers: { 'Content-Type': 'application/json' }, body: JSON.stringify(body || {}) })
      .then(function (r) { return r.json().then(function (j) { if (!r.ok) { throw new Error(j.description); } return j; }); });
  }
  window.paypal = { Button: { render: function (options, selector) {
    var box = document.querySelector(selector), button = document.createElement('button'), note = document.createElement('div');
    button.textContent = 'Pay with PayPal';
    box.appendChild(button); box.appendChild(note);
    button.onclick = function (e) {
      e.preventDefault();
      var actions = { payment: { create: function (p) { return post('/v1/payments/payment', p.payment).then(function (j) { return j.id; }); } } };
      Promise.resolve(options.payment({}, actions)).then(function (id) {
        return post('/v1/payments/payment/' + id + '/execute').then(function () {
          return options.onAuthorize({ paymentID: id }, { payment: { execute: function () { return Promise.resolve(); } } });
        });
      }).catch(function (err) { note.textContent = err.message; if (options.onError) { options.onError(err); } });
    };
  } } };
})();
